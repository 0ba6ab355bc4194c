' Validates and loads data for the product form: it resolves the typed manufacturer, fills the
' fiscal operations for the chosen classification, reconciles controlled-item lots with stock,
' checks whether a product exists in a store and tests whether any search filter is set. All of
' them run their queries through the shared _oComando and _oAdo, so each one overwrites the
' command text left by the last. They read the current product row _drPesquisa. VerificaFabricante
' also keeps _drFabricante and _sCodFab in step with FabricanteTextBox.
Imports System.Drawing.Printing
Imports Auxiliares
Imports TorneRia
Imports Almevik.CommandProduto
Imports Almevik.StringConexao
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports ZenreRa
Imports System.Drawing
Imports Sel001
Imports System.ServiceModel

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tecla may be Nothing; only the empty-box check reads it. A lookup runs when the typed text
    ''' differs from the current manufacturer's dsc_fantasia, when nothing is chosen yet and the box
    ''' holds a name other than "INDETERMINADO", or when Enter is pressed on an empty box. Nothing
    ''' happens while F9Button has focus.
    ''' </summary>
    Private Sub VerificaFabricante(Tecla As KeyEventArgs)
        Dim dsFabricante As New DataTable
        Dim oBrowse As New Almevik.FormbrowsePrd
        Dim bVerifica As Boolean
        Dim bAtribui As Boolean
        Dim FrmFab As New FormFabricante.FormFor001
        Try
            bVerifica = False
            bAtribui = False
            If Not F9Button.Focused AndAlso _drFabricante IsNot Nothing AndAlso Trim(FabricanteTextBox.Text) <> String.Empty AndAlso Trim(FabricanteTextBox.Text) <> "INDETERMINADO" AndAlso Trim(_drFabricante.Item("dsc_fantasia")) <> Trim(FabricanteTextBox.Text) Then
                bVerifica = True
            ElseIf Not F9Button.Focused AndAlso _drFabricante Is Nothing AndAlso Trim(FabricanteTextBox.Text) <> "INDETERMINADO" AndAlso FabricanteTextBox.Text <> String.Empty Then
                bVerifica = True
            ElseIf Not F9Button.Focused AndAlso Tecla IsNot Nothing AndAlso Tecla.KeyValue = Keys.Enter AndAlso FabricanteTextBox.Text = String.Empty Then
                bVerifica = True
            End If
            If bVerifica Then
                ' The code is cleared before the lookup, so it is only set again from a row
                ' actually found, or restored from the previous _drFabricante.
                _sCodFab = String.Empty
                Dim sFabricante As DataRow = Nothing
                _oComando.Connection = GenericCommand.GenericConnection
                _oComando.CommandText = Fabricante(FabricanteTextBox.Text, "S", "", False, True, False)
                If _oAdo.GenericReadSql(dsFabricante, _oComando, "Fabricante", Nothing, True) Then
                    ' A single match is taken at once. Any other count goes to the browse list,
                    ' and a Nothing result falls through to the branches below.
                    If dsFabricante.Rows.Count = 1 Then
                        sFabricante = dsFabricante.Rows(0)
                    Else
                        sFabricante = oBrowse.BrowseTable(dsFabricante, "Fabricante", "F", False, False, False, True, True, False, False)
                    End If
                End If
                If sFabricante IsNot Nothing Then
                    _drFabricante = sFabricante
                    FabricanteTextBox.Text = _drFabricante.Item("dsc_fantasia")
                    _sCodFab = _drFabricante.Item("COD_FABRICANTE")
                    If ProprioCheckBox.Enabled Then
                        ProprioCheckBox.Select()
                    ElseIf LinhaComboBox.Enabled Then
                        LinhaComboBox.Select()
                    End If
                ElseIf dsFabricante.Rows.Count = 0 Then
                    ' Reached only when the query returned no rows. It offers to open the
                    ' manufacturer registration form with the typed name already filled in.
                    If MessageBox.Show(Me, "Não Foi Possível Encontrar Fabricante" & vbNewLine & _
                                       "          Deseja Cadastrar?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                           MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        FrmFab._bProd = True
                        FrmFab.DescricaoTextBox.Text = FabricanteTextBox.Text
                        FrmFab.ShowDialog(Me)
                        FabricanteTextBox.Text = FrmFab.DescricaoTextBox.Text
                        ' A _bProd still True after the dialog counts as no registration and
                        ' empties the box. Otherwise the returned description is searched again
                        ' and its first row is taken.
                        If FrmFab._bProd Then
                            FabricanteTextBox.Text = String.Empty
                        End If
                        If FabricanteTextBox.Text <> String.Empty Then
                            _oComando.CommandText = Fabricante(FabricanteTextBox.Text, "S", "", False, True, False)
                            If _oAdo.GenericReadSql(dsFabricante, _oComando, "Fabricante", Nothing, True) Then
                                sFabricante = dsFabricante.Rows(0)
                                _drFabricante = sFabricante
                                FabricanteTextBox.Text = _drFabricante.Item("dsc_fantasia")
                                _sCodFab = _drFabricante.Item("COD_FABRICANTE")
                            Else

                                FabricanteTextBox.Text = String.Empty

                            End If
                        End If

                    Else
                        ' When the user declines, the previous manufacturer is put back if there
                        ' was one. With none, the box and code are cleared and focus returns to
                        ' the box.
                        If _drFabricante IsNot Nothing Then
                            bAtribui = True
                        Else
                            FabricanteTextBox.Text = String.Empty
                            _sCodFab = String.Empty
                            FabricanteTextBox.Select()
                            Exit Sub
                        End If

                    End If
                ElseIf _drFabricante IsNot Nothing Then
                    ' The browse list was closed without a choice while rows existed, so the
                    ' previous manufacturer is kept.
                    bAtribui = True
                End If
                ' A restore shows the old name again and selects it so it can be retyped. After a
                ' successful pick, focus moves to ProprioCheckBox, or else to LinhaComboBox.
                If bAtribui Then
                    If _drFabricante IsNot Nothing Then
                        FabricanteTextBox.Text = _drFabricante.Item("dsc_fantasia")
                        _sCodFab = _drFabricante.Item("COD_FABRICANTE")
                    End If
                    FabricanteTextBox.SelectAll()
                Else
                    If ProprioCheckBox.Enabled Then
                        ProprioCheckBox.Select()
                    ElseIf LinhaComboBox.Enabled Then
                        LinhaComboBox.Select()
                    End If
                End If
            End If
        Catch _Ex As Exception
            MessageBox.Show(Me, _Ex.Message, "Erro Verifica Fabricante", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#Region "Funções"


    ''' <summary>
    ''' Returns True only when at least one fiscal operation row was loaded. It returns False when
    ''' no classification is set, when the read fails or when an error is caught.
    ''' </summary>
    Private Function VerificaFiscais() As Boolean
        Dim sCodPro As New String(String.Empty)
        Try
            If CStr(Trim(ClassificacaoTextBox.Text)) <> String.Empty AndAlso _drClasfis IsNot Nothing AndAlso _drClasfis.Item("COD_CLASSIFICACAO") IsNot Nothing Then
                _dtOperacao = New DataTable
                VerificaFiscais = False
                OperacaoComboBox.Items.Clear()
                sCodPro = String.Empty
                ' A product that has no COD_PRODUTO yet sends an empty code, so the query is
                ' filtered by classification and store only.
                If (_drPesquisa IsNot Nothing) AndAlso _drPesquisa.Item("COD_PRODUTO").ToString() <> String.Empty Then
                    sCodPro = _drPesquisa.Item("COD_PRODUTO")
                End If
                _oComando.CommandText = OperacaoFiscal("A1", _drClasfis.Item("COD_CLASSIFICACAO"), "", "", "", "",
                                                       "", "", Almevik.ProPublicas.sCodLoja, sCodPro)

                If _oAdo.GenericReadSql(_dtOperacao, _oComando, "Operacao", Nothing, True) Then
                    If _dtOperacao.Rows.Count > 0 Then
                        For _i As Integer = 0 To _dtOperacao.Rows.Count - 1
                            OperacaoComboBox.Items.Add(_dtOperacao.Rows(_i)("DSC_OPERACAO"))
                            ' The first operation becomes the combo's text. The combo is refreshed
                            ' and pending events are processed before the text is set.
                            If _i = 0 Then
                                If OperacaoComboBox.Items.Count > 0 Then
                                    OperacaoComboBox.Refresh()
                                    Application.DoEvents()
                                    OperacaoComboBox.Text = _dtOperacao.Rows(_i)("DSC_OPERACAO")
                                End If
                            End If
                        Next
                        VerificaFiscais = True
                    End If
                End If
            End If
        Catch ex As Exception
            VerificaFiscais = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaFiscais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Compares the sum of the lot quantities with QTA_ESTOQUE. For example, with stock 10 and lots
    ''' adding up to 7, the lot dialog opens. Lots entered as 4 and 6 are then written and True is
    ''' returned, while 4 and 5 bring a warning and False. Called from
    ''' ControleCheckBox_CheckedChanged, where False unchecks the box. Unlike its neighbours it
    ''' rethrows errors instead of showing them.
    ''' </summary>
    Private Function VerificaLote() As Boolean
        Dim dsLoteEst As New DataSet
        Dim _iQtdTotal As Decimal = 0
        Dim _Lote As New Almevik.FormPrVcto
        Dim oEspera As New FrmShowAlert
        Try
            VerificaLote = False
            ' A product whose stock is below 1 skips the check and returns True.
            If _drPesquisa IsNot Nothing AndAlso _drPesquisa.Item("QTA_ESTOQUE") >= 1 Then
                _oComando.CommandText = CommandProduto.Lote
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODPRODUTO", CodigoTextBox.Text)
                    .AddWithValue("@codloja", Almevik.ProPublicas.sCodLoja)
                End With
                oEspera.lblMSG.Text = "Verificando Lotes Existente."
                oEspera.Show(Me)
                oEspera.lblMSG.Refresh()
                oEspera.Refresh()
                If _oAdo.GenericReadSql(dsLoteEst, _oComando, "Lote", Nothing, True) Then
                    If dsLoteEst.Tables.Count >= 1 Then
                        For _i As Integer = 0 To dsLoteEst.Tables(0).Rows.Count - 1
                            dsLoteEst.Tables(0).TableName = CodigoTextBox.Text
                            ' Dates are converted with DToCT before the lots are handed to the
                            ' dialog. The dialog's values go back through CToS when they are
                            ' inserted.
                            dsLoteEst.Tables(0).Rows(_i)("VENCIMENTO") = _oData.DToCT(dsLoteEst.Tables(0).Rows(_i)("VENCIMENTO"))
                            dsLoteEst.Tables(0).Rows(_i)("FABRICACAO") = _oData.DToCT(dsLoteEst.Tables(0).Rows(_i)("FABRICACAO"))
                            _iQtdTotal += dsLoteEst.Tables(0).Rows(_i)("QTD")
                        Next
                    End If
                End If
                ' When the lots already match the stock, no dialog opens and the result is True.
                If _iQtdTotal <> _drPesquisa.Item("QTA_ESTOQUE") Then
                    Auxiliar.FechaShow(oEspera)
                    _Lote.bPsicotropico = True
                    _Lote.dQtd = _drPesquisa.Item("QTA_ESTOQUE")
                    _Lote.dsLote = dsLoteEst
                    _Lote.sCodProd = _drPesquisa.Item("COD_PRODUTO")
                    _Lote.ShowDialog(Me)

                    ' The total is reset so that only the lots returned by the dialog are counted.
                    _iQtdTotal = 0
                    If _Lote.dtLote.Rows.Count > 0 Then
                        For _i As Integer = 0 To _Lote.dtLote.Rows.Count - 1
                            _iQtdTotal += _Lote.dtLote.Rows(_i)("QTD")
                        Next
                    End If

                    If _iQtdTotal = _drPesquisa.Item("QTA_ESTOQUE") Then
                        Auxiliar.FechaShow(oEspera)
                        oEspera = New FrmShowAlert
                        oEspera.lblMSG.Text = "Gravando Lotes."
                        oEspera.Show(Me)
                        oEspera.lblMSG.Refresh()
                        oEspera.Refresh()
                        ' ZeraLote leads the batch, so the inserted rows replace the store's
                        ' existing lots instead of adding to them. Everything runs in one
                        ' execution.
                        _oComando.CommandText = CommandProduto.ZeraLote(_drPesquisa.Item("COD_PRODUTO"), Almevik.ProPublicas.sCodLoja)
                        For _i As Integer = 0 To _Lote.dtLote.Rows.Count - 1
                            With _Lote.dtLote.Rows(_i)
                                ' Each lot is written with its own LOTE, QTD, VENCIMENTO and
                                ' FABRICACAO. It is dated with the company's DTA_FATURAMENTO.
                                _oComando.CommandText &= CommandProduto.InserirLote(.Item("LOTE").ToString.Trim, _drPesquisa.Item("COD_PRODUTO"), Almevik.ProPublicas.sCodLoja, "9999999",
                                                                          _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), "A",
                                                                          .Item("QTD"), _oData.CToS(.Item("VENCIMENTO")),
                                                                          _oData.CToS(.Item("FABRICACAO")), 0D)
                            End With
                        Next
                        If _oComando.CommandText <> String.Empty Then
                            ' The log entry, which includes the executed SQL, is written only
                            ' after the batch succeeds. Only that path returns True.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                Registra_Ocor("Zerou Lote em Cadastro de produto e Adicionou Lotes" & vbNewLine &
                                              _oComando.CommandText, _oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "P", _drPesquisa.Item("COD_PRODUTO"), Almevik.ProPublicas.sUser, Nothing)
                                VerificaLote = True
                            End If
                        End If
                    Else
                        Auxiliar.FechaShow(oEspera)
                        MessageBox.Show(Me, "Produto Controlado Com Lote Diferente da Quantidade de Estoque.", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    VerificaLote = True
                End If
            Else
                VerificaLote = True
            End If
        Catch ex As Exception
            Throw New Exception("VerificaLote" & vbNewLine & ex.Message)
        Finally
            ' Runs on every path, so the waiting alert is closed and the lot dialog is disposed
            ' even when an exception is rethrown.
            Auxiliar.FechaShow(oEspera)
            _Lote.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' True when the query returns at least one row for the given store and product. It is False
    ''' for an empty result, a failed read or a caught error, and an error also shows a message.
    ''' </summary>
    Private Function VerificaProduto(ByVal sCodLoja As String, ByVal sCodProd As String) As Boolean
        Dim dsProduto As New DataTable
        VerificaProduto = False
        Try
            _oComando.CommandText = VerProduto()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@codloja", sCodLoja)
                .AddWithValue("@codpro", sCodProd)
            End With
            If _oAdo.GenericReadSql(dsProduto, _oComando, "Produto", Nothing, True) Then
                If dsProduto.Rows.Count > 0 Then
                    VerificaProduto = True
                Else
                    VerificaProduto = False
                End If
            End If
        Catch _Ex As Exception
            MessageBox.Show(Me, _Ex.Message, "Erro VerificaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' True when any criterion in _oSele is set: a non-empty string, or a non-zero price, ranking
    ''' or IPI value. False when all of them are blank or zero.
    ''' </summary>
    Private Function verificaSel() As Boolean

        Try
            If _oSele.sAtributo1 = String.Empty AndAlso
                _oSele.sAtributo2 = String.Empty AndAlso
                _oSele.sClassificacao = String.Empty AndAlso
                _oSele.sCurvaqtd = String.Empty AndAlso
                _oSele.sCurvavalor = String.Empty AndAlso
                _oSele.sDataprecoate = String.Empty AndAlso
                _oSele.sDataprecode = String.Empty AndAlso
                _oSele.sDescricaoate = String.Empty AndAlso
                _oSele.sDataprecode = String.Empty AndAlso
                _oSele.sDescricaoate = String.Empty AndAlso
                _oSele.sDescricaode = String.Empty AndAlso
                _oSele.sEndereco = String.Empty AndAlso
                _oSele.sEstAte = String.Empty AndAlso
                _oSele.sEstDe = String.Empty AndAlso
                _oSele.sFabricante = String.Empty AndAlso
                _oSele.sFornecedor = String.Empty AndAlso
                _oSele.sGrupo = String.Empty AndAlso
                _oSele.sKit = String.Empty AndAlso
                _oSele.sLinha = String.Empty AndAlso
                _oSele.sMaiorque = String.Empty AndAlso
                _oSele.sMenorque = String.Empty AndAlso
                _oSele.dPrecoate = 0 AndAlso
                _oSele.dPrecode = 0 AndAlso
                _oSele.iRankingqtdate = 0 AndAlso
                _oSele.iRankingqtdde = 0 AndAlso
                _oSele.dRankingvalorate = 0 AndAlso
                _oSele.dRankingvalorde = 0 AndAlso
                _oSele.sSituacao = String.Empty AndAlso
                _oSele.sStatus = String.Empty AndAlso
                _oSele.sTipo = String.Empty AndAlso
                _oSele.sTributacao = String.Empty AndAlso
                _oSele.sTributacaoporcentagen = String.Empty AndAlso
                _oSele.dValoripi = 0 AndAlso
                _oSele.sVencimento = String.Empty Then
                verificaSel = False
            Else
                verificaSel = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaSel", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            verificaSel = False
        End Try
    End Function

#End Region

End Class
