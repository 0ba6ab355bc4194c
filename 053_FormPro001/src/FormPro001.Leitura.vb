' Helpers for the product registration form: snapshotting the editable fields, resetting them to
' defaults, maintaining batch (lot) records for stocked products, checking whether a fiscal
' operation exists, and reading demand and inventory numbers. LerTela folds the field values into
' the single string _sTela, and LimpaForm resets the fields in two tiers before calling
' LimpaFiscais for the tax fields. Lote, PegaDemandaCAnt and PegaNroInv all reuse the form's
' shared _oComando and overwrite its text, while Operacao builds its own GenericCommand. Lote,
' Operacao and PegaNroInv rethrow errors with their own name as a prefix, while LimpaForm and
' PegaDemandaCAnt show a message box instead.
Imports Auxiliares.Constantes
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.Util
Imports Almevik
Imports Almevik.ProPublicas

''' <remarks>Aqui temos os métodos do form.</remarks>
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Atributos do Form"

#End Region

#Region "Metodos Particulares do Form"

    ''' <summary>
    ''' Builds _sTela by joining trimmed field values with no separator. Trim on a CheckBox.Checked
    ''' value turns the Boolean into "True" or "False", so each check box adds one of those words to
    ''' the string.
    ''' </summary>
    Private Sub LerTela()

        _sTela = Trim(Atributo1ComboBox.Text) & Trim(Atributo2ComboBox.Text) & Trim(ClassificacaoTextBox.Text) &
            Trim(CodigoTextBox.Text) & Trim(ControleCheckBox.Checked) & Trim(DcalculadaTextBox.Text) &
            Trim(DinformadaTextBox.Text) & Trim(DescontoTextBox.Text) & Trim(DescricaoTextBox.Text) &
            Trim(EmbalagemTextBox.Text) & Trim(EnderecoComboBox.Text) & Trim(EstoqueTextBox.Text) &
            Trim(EtiquetaComboBox.Text) & Trim(EntradaTextBox.Text) & Trim(GrupoComboBox.Text) & Trim(KitCheckBox.Checked) &
            Trim(LinhaComboBox.Text) & Trim(MargemTextBox.Text) & Trim(MaximoTextBox.Text) & Trim(MaxSimNaoLabel.Text) &
            Trim(MinimoTextBox.Text) & Trim(PrecocompraTextBox.Text) & Trim(PrecoVendaTextBox.Text) & Trim(TecnicaTextBox.Text) &
            Trim(TipoComboBox.Text) & Trim(UnidadeComboBox.Text) & Trim(ValidoTEditData.Text) & Trim(ValorDescontoTextBox.Text) &
            Trim(ArredCheckBox.Checked) & Trim(ProprioCheckBox.Checked) & Trim(ComplTextBox.Text) & Trim(ComplComboBox.Text) &
            Trim(EndSimNaoLabel.Text) & Trim(MargemCheckBox.Checked) & Trim(ReducaoCheckBox.Checked) & Trim(ObservacaoTextBox.Text) &
            Trim(CestTextBox.Text) & Trim(TussTextBox.Text)

        ' The fabricante part uses the stored code _sCodFab, not the visible text. It is added
        ' only when the text box is filled in.
        If Trim(FabricanteTextBox.Text) <> String.Empty Then
            _sTela = _sTela & _sCodFab
        End If
        ' The classification code is appended only while a classification row is loaded. LimpaForm
        ' sets _drClasfis to Nothing, which removes this part from the snapshot.
        If Not _drClasfis Is Nothing Then
            _sTela = _sTela & _drClasfis.Item("COD_CLASSIFICACAO")
        End If

        ' The dimension fields and the loyalty check box are appended after the optional parts
        ' above, so they always end the string.
        _sTela = _sTela & Trim(AlturaTextBox.Text) & Trim(AlturaComboBox.Text) & Trim(LarguraTextBox.Text) &
          Trim(LarguraComboBox.Text) & Trim(ComprimentoTextBox.Text) & Trim(ComprimentoComboBox.Text) & Trim(FidelidadeCheckBox.Checked)

    End Sub

    ''' <summary>
    ''' Code fields are emptied, while the percentage and value fields get "0,00", written with a
    ''' comma decimal to match the formatted values used elsewhere on the form.
    ''' </summary>
    Private Sub LimpaFiscais()
        OrigemTextBox.Text = String.Empty
        CofinsTextBox.Text = String.Empty
        PisTextBox.Text = String.Empty
        IpiTextBox.Text = "0,00"
        TribTextBox.Text = String.Empty
        TributacaoTextBox.Text = "0,00"
        MvaTextBox.Text = String.Empty
        SitTextBox.Text = String.Empty
        SituacaoTextBox.Text = "0,00"
        PerPisTextBox.Text = "0,00"
        PerCofinsTextBox.Text = "0,00"
        CfopTextBox.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Resets the form in two tiers. When bMantem is False, the grouping fields (line, attributes,
    ''' unit, group, type, kit, dimensions) are cleared and the product data are always reset. When
    ''' bMantem is True, the grouping fields are kept, and the product data survive only if the INI
    ''' key Manter is "S" in any case. Example: bMantem True with INI value "s" clears only the
    ''' code, stock, calculated demand and technical fields.
    ''' </summary>
    Private Sub LimpaForm(bMantem As Boolean)
        Dim sRet As String = "N"
        Dim bManterPro As Boolean = False

        Try
            _bAlteraCodigo = False
            _bAltVda = False

            InfoLabel.Text = String.Empty

            If bMantem Then
                ' sRet goes in as "N" and is read from ONLINE.INI in the current directory. Any
                ' value other than "S" or "s" leaves bManterPro False.
                objINI.VarInis("Cadastro Produto", "Manter", sRet, CurDir() & "\ONLINE.INI", "RW")
                bManterPro = sRet.ToUpper = "S"
            End If

            ' These four fields are cleared on every call, whatever the flags.
            CodigoTextBox.Text = String.Empty
            EstoqueTextBox.Text = objAUX.FormatDec("0,00", iCasasQtd, True)
            DcalculadaTextBox.Text = objAUX.FormatDec("0,00", 4, True)
            TecnicaTextBox.Text = String.Empty


            If Not bMantem Then
                ProprioCheckBox.Checked = False
                ' Each combo is blanked only when it has items, so the code does not touch empty
                ' lists.
                If LinhaComboBox.Items.Count > 0 Then
                    LinhaComboBox.Text = ""
                End If
                If Atributo1ComboBox.Items.Count > 0 Then
                    Atributo1ComboBox.Text = ""
                End If
                If Atributo2ComboBox.Items.Count > 0 Then
                    Atributo2ComboBox.Text = ""
                End If
                If UnidadeComboBox.Items.Count > 0 Then
                    UnidadeComboBox.Text = ""
                End If
                If GrupoComboBox.Items.Count > 0 Then
                    GrupoComboBox.Text = ""
                End If
                If TipoComboBox.Items.Count > 0 Then
                    TipoComboBox.Text = ""
                End If

                KitCheckBox.Checked = False
                ' The first entry is selected and then the text is blanked. The numeric field
                ' beside it is reset to zero with three decimals.
                If ComplComboBox.Items.Count > 0 Then
                    ComplComboBox.SelectedIndex = 0
                End If
                ComplTextBox.Text = objAUX.FormatDec("0", 3, True)
                ComplComboBox.Text = String.Empty
                If AlturaComboBox.Items.Count > 0 Then
                    AlturaComboBox.SelectedIndex = 0
                End If
                AlturaTextBox.Text = objAUX.FormatDec("0", 3, True)
                AlturaComboBox.Text = String.Empty
                If LarguraComboBox.Items.Count > 0 Then
                    LarguraComboBox.SelectedIndex = 0
                End If
                LarguraTextBox.Text = objAUX.FormatDec("0", 3, True)
                LarguraComboBox.Text = String.Empty
                If ComprimentoComboBox.Items.Count > 0 Then
                    ComprimentoComboBox.SelectedIndex = 0
                End If
                ComprimentoTextBox.Text = objAUX.FormatDec("0", 3, True)
                ComprimentoComboBox.Text = String.Empty
                ArredCheckBox.Checked = False
                If RemotaComboBox.Items.Count > 0 Then
                    RemotaComboBox.Text = ""
                End If

            End If

            ' Product-specific data, dates, prices, limits and the fiscal block are reset unless
            ' the INI flag asked to keep them.
            If Not bManterPro Then

                _sCodFab = String.Empty
                CodigoTextBox.Text = String.Empty
                DescricaoTextBox.Text = String.Empty
                FabricanteTextBox.Text = String.Empty
                DataAtualLabel.Text = _oData.DToC(PegaData())

                PrecocompraTextBox.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                EmbalagemTextBox.Text = objAUX.FormatDec("1,00", iCasasQtd, True)
                MargemTextBox.Text = objAUX.FormatDec("1,00", 4, True)
                PrecoVendaTextBox.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                DescontoTextBox.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                VdescontoLabel.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                ValorDescontoTextBox.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                ValidoTEditData.Text = "__/__/____"
                MaximoTextBox.Text = objAUX.FormatDec("0,00", iCasasVlr, True)
                MaxSimNaoLabel.Text = String.Empty
                MaxSimNaoLabel.ForeColor = Color.Black

                If EnderecoComboBox.Items.Count > 0 Then
                    EnderecoComboBox.Text = ""
                End If
                ' The label combo defaults to its second entry, not its first.
                If EtiquetaComboBox.Items.Count > 0 Then
                    EtiquetaComboBox.SelectedIndex = 1
                End If

                ClassificacaoTextBox.Text = String.Empty
                ControleCheckBox.Checked = False
                MinimoTextBox.Text = objAUX.FormatDec("0,00", 4, True)
                DinformadaTextBox.Text = objAUX.FormatDec("0,00", 4, True)
                CodigoTextBox.Text = String.Empty
                EndSimNaoLabel.Text = String.Empty
                MaxSimNaoLabel.Text = String.Empty
                MaxSimNaoLabel.ForeColor = Color.Black
                ObservacaoTextBox.Text = String.Empty
                TussTextBox.Text = String.Empty
                ' Clearing the operation list and the classification row keeps LerTela from
                ' appending a stale classification code.
                OperacaoComboBox.Items.Clear()
                _drClasfis = Nothing
                LimpaFiscais()

            End If

            ' In insert mode only, the fixed-margin check box follows the company's
            ' FLG_MARGEM_FIXO flag.
            If _bInserir Then
                MargemCheckBox.Checked = (drEmpresa.Item("FLG_MARGEM_FIXO").ToString.ToUpper = "S")
            End If

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller continues with a partly
            ' reset form.
            MessageBox.Show(Me, ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when no lot work is needed, when the user leaves the lot grid with F9, when the
    ''' grid lots match the stored ones, or when the lots are rewritten successfully. It returns
    ''' False when the grid total differs from stock or the save fails. Example: with stock 10, grid
    ''' lots of 6 and 4 pass the check, while 6 and 3 (total 9) show a warning and return False.
    ''' </summary>
    Private Function Lote() As Boolean

        Dim dtGrid As DataSet = New DataSet
        Dim dQtd As Decimal = 0
        Dim oFormGrid As New FormPrVcto
        Dim frmShow As New Auxiliares.FrmShowAlert
        Dim dtGridBase As DataTable = New DataTable
        Dim bRet As Boolean

        Try
            Lote = False

            ' Products with stock below 1, including zero or fractional amounts, skip lot handling
            ' and return True at the Else branch.
            If Not _drPesquisa Is Nothing AndAlso _drPesquisa("QTA_ESTOQUE") >= 1 Then
                _oComando.CommandText = CommandProduto.Lote()
                ' Limpando e Setando parametro
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODPRODUTO", CodigoTextBox.Text)
                    .AddWithValue("@codloja", sCodLoja)
                End With

                frmShow.lblMSG.Text = "Verificando Lotes Existente."
                frmShow.Show(Me)
                frmShow.lblMSG.Refresh()
                frmShow.Refresh()
                ' The loaded table is renamed to the product code, and its dates are rewritten as
                ' text by DToCT before being shown. dtGridBase refers to this same table, so it
                ' sees the converted values.
                If _oAdo.GenericReadSql(dtGrid, _oComando, "Lote") Then
                    If dtGrid.Tables.Count >= 1 Then
                        dtGridBase = dtGrid.Tables(0)
                        For i = 0 To dtGrid.Tables(0).Rows.Count - 1
                            dtGrid.Tables(0).TableName = CodigoTextBox.Text
                            dtGrid.Tables(0).Rows(i).Item("VENCIMENTO") = _oData.DToCT(CDate(dtGrid.Tables(0).Rows(i).Item("VENCIMENTO")))
                            dtGrid.Tables(0).Rows(i).Item("FABRICACAO") = _oData.DToCT(CDate(dtGrid.Tables(0).Rows(i).Item("FABRICACAO")))
                            dQtd = dQtd + dtGrid.Tables(0).Rows(i).Item("QTD")
                        Next
                    End If
                End If
                FechaShow(frmShow)

                ' The lot grid receives the psychotropic flag, the stock quantity, the loaded lots
                ' and the product code. It runs modally, so everything below sees the user's
                ' edits.
                oFormGrid.bPsicotropico = ControleCheckBox.Checked
                oFormGrid.dQtd = _drPesquisa("QTA_ESTOQUE")
                oFormGrid.dsLote = dtGrid
                oFormGrid.sCodProd = _drPesquisa.Item("COD_PRODUTO")
                oFormGrid.ShowDialog(Me)

                ' The total summed from the loaded rows is thrown away here. Only the grid's own
                ' rows are summed for the stock check.
                dQtd = 0
                If oFormGrid._bF9 Then
                    Lote = True
                    Exit Function
                Else
                    If oFormGrid.dtLote.Rows.Count > 0 Then
                        For j = 0 To oFormGrid.dtLote.Rows.Count - 1
                            dQtd = dQtd + oFormGrid.dtLote.Rows(j).Item("QTD")
                        Next
                    End If

                    bRet = False
                    ' The grid total must equal the stock exactly before any lot comparison or
                    ' save takes place.
                    If dQtd = _drPesquisa("QTA_ESTOQUE") Then

                        'CONFERE SE OS LOTES DO GRID FORAM ALTERADOS EM RELACAO AOS EXISTENTES
                        If dtGridBase.Rows.Count <> oFormGrid.dtLote.Rows.Count Then
                            bRet = True
                        Else
                            ' Each stored lot is looked up in the grid by lot, expiry and
                            ' manufacture date. Single quotes in the lot are doubled so the Select
                            ' filter stays valid.
                            For i = 0 To dtGridBase.Rows.Count - 1
                                Dim result() As DataRow = oFormGrid.dtLote.Select("LOTE = '" & dtGridBase.Rows(i).Item("LOTE").ToString.Replace("'", "''") &
                                                                                  "' AND VENCIMENTO = '" & _oData.DToCT(CDate(dtGrid.Tables(0).Rows(i).Item("VENCIMENTO"))) &
                                                                                  "' AND FABRICACAO = '" & _oData.DToCT(CDate(dtGrid.Tables(0).Rows(i).Item("FABRICACAO"))) & "'")

                                ' A missing match ends the loop at once. A quantity difference
                                ' marks a change but keeps scanning.
                                If result.Count = 0 Then
                                    bRet = True
                                    Exit For
                                Else
                                    If result(0).Item("QTD") <> dtGridBase.Rows(i).Item("QTD") Then
                                        bRet = True
                                    End If
                                End If

                            Next
                        End If

                        ' The whole rewrite is one command text, a zeroing of the product's lots
                        ' followed by one insert per grid row. It runs in a single call, stamped
                        ' with the billing date plus the current time.
                        If bRet Then
                            FechaShow(frmShow)
                            frmShow = New Auxiliares.FrmShowAlert
                            frmShow.lblMSG.Text = "Gravando Lotes."
                            frmShow.Show(Me)
                            frmShow.lblMSG.Refresh()
                            frmShow.Refresh()
                            _oComando.CommandText = CommandProduto.ZeraLote(_drPesquisa("COD_PRODUTO"), sCodLoja)
                            For i = 0 To oFormGrid.dtLote.Rows.Count - 1
                                With oFormGrid.dtLote.Rows(i)
                                    _oComando.CommandText &= CommandProduto.InserirLote(.Item("LOTE").ToString.Trim,
                                         _drPesquisa("COD_PRODUTO"),
                                         sCodLoja,
                                         "9999999",
                                         _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")) & " " & _oData.DToHS(Date.Now),
                                         "A",
                                         CDec(.Item("QTD")),
                                         _oData.CToS(.Item("VENCIMENTO")),
                                         _oData.CToS(.Item("FABRICACAO")),
                                         0)
                                End With
                            Next

                            ' On success, the occurrence log records the full SQL text under the
                            ' product code and the current user.
                            If _oComando.CommandText <> String.Empty Then
                                If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                    Registra_Ocor("Zerou Lote em Cadastro de produto e Adicionou Lotes" & vbCr & vbLf & _oComando.CommandText,
                                                  _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "P",
                                                  _drPesquisa("COD_PRODUTO"), ProPublicas.sUser)
                                    Lote = True
                                End If
                            End If
                        Else
                            Lote = True
                        End If

                    Else
                        FechaShow(frmShow)
                        MessageBox.Show(Me, "Produto Com Lote Diferente da Quantidade de Estoque.", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            Else
                ' Reached when no product is loaded or stock is below 1.
                Lote = True
            End If

        Catch ex As Exception
            ' Wrapping the error with the method name keeps the origin visible to the caller that
            ' catches it.
            Throw New Exception("Lote" & vbNewLine & ex.Message)
        Finally
            ' The alert is closed and the grid form disposed on every exit path, including the F9
            ' early return.
            FechaShow(frmShow)
            oFormGrid.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Counts matching fiscal operations for the given classification, store, document type, state,
    ''' operation and product. It returns True only when the first cell of the first row is above
    ''' zero, for example 0 gives False and 3 gives True. Its own command keeps _oComando untouched.
    ''' </summary>
    Private Function Operacao(sCodClasfis As String, sCnpj As String, sEstado As String,
                              sOperacao As String, sTipoOperacao As String, sCodLoja As String,
                              sCodProd As String) As Boolean

        Dim dtOpera As DataTable = New DataTable
        Dim oComando As New GenericCommand

        Try
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = CommandProduto.OperacaoFiscal
            Operacao = False

            ' Setando parametro
            With oComando.Parameters
                .AddWithValue("@CODCLASSIFICACAO", sCodClasfis)
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@FLAGCGCPF", sCnpj)
                .AddWithValue("@FLAGESTADO", sEstado)
                .AddWithValue("@FLAGTIPOOPERACAO", sTipoOperacao)
                .AddWithValue("@FLAGOPERACAO", sOperacao)
                .AddWithValue("@CODPRODUTO", sCodProd)
            End With

            If _oAdo.GenericReadSql(dtOpera, oComando, "Operacao") Then
                Operacao = dtOpera.Rows.Count > 0 AndAlso dtOpera.Rows(0).Item(0) > 0
            End If

        Catch ex As Exception
            Throw New Exception("Operacao" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' dDemandaCAnt is assigned only when the query returns a row. Otherwise the caller's value is
    ''' left as it was, and errors appear as a message box instead of propagating.
    ''' </summary>
    Private Sub PegaDemandaCAnt(sCodProduto As String, ByRef dDemandaCAnt As Decimal)

        Dim dtDemanda As DataTable = New DataTable

        Try
            With _oComando
                .CommandText = CommandProduto.SelectDemandaC
                .Parameters.Clear()
                .Parameters.AddWithValue("@CODLOJA", sCodLoja)
                .Parameters.AddWithValue("@CODPRODUTO", sCodProduto)
            End With
            If _oAdo.GenericReadSql(dtDemanda, _oComando, "Demanda") AndAlso dtDemanda.Rows.Count > 0 Then
                dDemandaCAnt = dtDemanda.Rows(0).Item("QTA_DEMANDA_CALCULADA")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaDemandaCAnt", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' The store code is placed in the command text, not bound as a parameter. The method returns
    ''' the first row's NRO_INVENTARIO, or an empty string when the query fails or returns no rows.
    ''' </summary>
    Private Function PegaNroInv(sCodLoja As String) As String

        Dim oDtMenor As DataTable = New DataTable

        Try
            PegaNroInv = String.Empty
            _oComando.CommandText = CommandProduto.NroInventario(sCodLoja)
            If _oAdo.GenericReadSql(oDtMenor, _oComando, "Inventario") Then
                If oDtMenor.Rows.Count > 0 Then
                    PegaNroInv = oDtMenor.Rows(0).Item("NRO_INVENTARIO").ToString
                End If
            End If


        Catch ex As Exception
            Throw New Exception("PegaNroInv" & vbNewLine & ex.Message)
        End Try

    End Function


#End Region

End Class
