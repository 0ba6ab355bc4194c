' Resets the note entry screen and builds the parameter set for saving a note. Limpatela works at
' two levels. With bInicia it clears the grid, header and footer. Without it, only the product
' entry fields are reset. Numeric boxes receive formatted zeros rather than empty text so they can
' still be parsed. ParametrosNota takes the header fields, footer labels, the _strNota totals, the
' ICMS values from CalculaBaseICMS and the transport fields, and refills the parameters of the
' shared _oComando without executing it.
Imports System.Data.OleDb
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    'Variável de Nota

#Region "Limpar Campos da Tela"
    ''' <summary>
    ''' With bInicia True, the grid's columns and rows and the header and footer are reset as well.
    ''' Otherwise only the product entry area is reset, so the note header and item list stay in
    ''' place between products. Errors are only shown and not rethrown, so the caller carries on
    ''' after a failed clear.
    ''' </summary>
    Private Sub Limpatela(Optional bInicia As Boolean = False)

        Try

            'Se estiver com flag para iniciar limpa tudo na primeira função
            If bInicia Then
                'Coluna
                ProdutoNotaDataGridView.Columns.Clear()
                'dados
                ProdutoNotaDataGridView.Rows.Clear()
                'Cabeçalho
                RelacionadoTextBox.Text = String.Empty
                TaxIdBox.Text = String.Empty
                CfopTextBox.Text = String.Empty
                InscricaoTextBox.Text = String.Empty
                EmissaoMaskedTextBox.Text = String.Empty
                DataMaskedTextBox.Text = String.Empty
                NotaTextBox.Text = String.Empty
                SerieTextBox.Text = String.Empty
                ModeloTextBox.Text = String.Empty
                UFComboBox.Text = String.Empty
                RetidoTextBox.Text = String.Empty
                ModeloFreteTextBox.Text = String.Empty
                'Rodapé
                ItensLabel.Text = String.Empty
                QtdeLabel.Text = String.Empty
                ' Footer money fields get "0" formatted with iCasasVlr decimals rather than an
                ' empty string. ParametrosNota reads VlrTotalLabel with Convert.ToDecimal, which
                ' fails on empty text.
                DescGeralTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                FreteNotaTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                RetidoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrBrutoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrDescTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrIPITextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrLiquidoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrOutrosTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrRepasseTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrSubsTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
                VlrTotalLabel.Text = objAUX.FormatDec("0", iCasasVlr, True)
                SubstituidoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            End If

            'Produtos
            QtdProdLabel.Text = String.Empty
            VlrProdLabel.Text = String.Empty
            DscProdutoTextBox.Text = String.Empty
            ' Quantity fields (RecebidoTextBox, EstLabel, EmbLabel) use iCasasQtd, while value
            ' fields use iCasasVlr, so each keeps its own number of decimals.
            RecebidoTextBox.Text = objAUX.FormatDec("0", iCasasQtd, True)
            BaseTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            IPITextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            OutrosTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            IsentoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            SubstituicaoTextBox.Text = objAUX.FormatDec("0", iCasasVlr, True)
            EstLabel.Text = objAUX.FormatDec("0", iCasasQtd, True)
            EmbLabel.Text = objAUX.FormatDec("0", iCasasQtd, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Limpatela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region "Procedimentos Para cadastra ou alterar"
    ''' <summary>
    ''' Rebuilds _oComando.Parameters from the current screen. The collection is cleared first so
    ''' that repeated saves on the same command do not pile up duplicate parameters. When
    ''' sNroNotaAnt is omitted it is sent as an empty string, and an omitted sDtaNotaAnt is sent as
    ''' DBNull.
    ''' </summary>
    Private Sub ParametrosNota(Optional sNroNotaAnt As String = "", Optional sDtaNotaAnt As Date = Nothing)

        'variáveis
        Const _sProc As String = "AtualizaNota"
        Dim sPed As String = String.Empty
        Dim dBase, dIcms, dIsento As Decimal

        Try

            Select Case _sTipoRel
                Case "C" 'Cliente
                Case "F" 'Fornecedor
                Case "L" 'Loja
            End Select

            ' Blank transport quantity, weights and freight are set to "0" before the parameters
            ' are built. IIf evaluates both of its branches, so the Convert.ToDecimal calls below
            ' run even for empty text and would throw. After this step those four parameters get 0
            ' and never DBNull. For example, a PesoBrutoTextBox holding "  " becomes "0", and
            ' @QTAPESOBRUTO is sent as 0.
            If Trim(QtdeTextBox.Text) = String.Empty Then
                QtdeTextBox.Text = "0"
            End If

            If Trim(PesoLiquidoTextBox.Text) = String.Empty Then
                PesoLiquidoTextBox.Text = "0"
            End If

            If Trim(PesoBrutoTextBox.Text) = String.Empty Then
                PesoBrutoTextBox.Text = "0"
            End If

            If Trim(FreteTransTextBox.Text) = String.Empty Then
                FreteTransTextBox.Text = "0"
            End If

            ' These labels feed @QTAPRODUTO and @QTAITENS through Convert.ToDecimal, so an empty
            ' label is set to "0" first.
            If ItensLabel.Text = String.Empty Then
                ItensLabel.Text = "0"
            End If

            If QtdeLabel.Text = String.Empty Then
                QtdeLabel.Text = "0"
            End If

            'Verifica o Valor de ICMS, base e isento(0)
            CalculaBaseICMS(dBase, dIcms, dIsento)

            'Monta o Comando
            With _oComando.Parameters
                'Limpa coleção
                .Clear()

                'Nota
                If Not _bNovo Then

                    ' Only an existing note (_bNovo False) can carry an order id from _drNota. An
                    ' IDE_PEDIDO that is DBNull or empty has empty ToString text and is sent as
                    ' DBNull.Value, as is the order id of every new note.
                    If _drNota("IDE_PEDIDO").ToString <> String.Empty Then
                        .AddWithValue("@IDEPEDIDO", Convert.ToInt32(_drNota("IDE_PEDIDO")))
                    Else
                        .AddWithValue("@IDEPEDIDO", DBNull.Value)
                    End If

                Else
                    .AddWithValue("@IDEPEDIDO", DBNull.Value)
                End If

                ' Parameters are added in a fixed order. Keep that order when the command binds
                ' parameters by position, as OleDb does for text commands, because there the names
                ' do not match placeholders.
                .AddWithValue("@CODRELACIONA", _relatedCode)
                .AddWithValue("@FLGRELACIONA", _sTipoRel)
                ' Notes saved through this procedure always get situation "F".
                .AddWithValue("@FLGSITUACAO", "F")
                .AddWithValue("@NROCNPJ", _cnpj)
                .AddWithValue("@VLRBASE", dBase)
                .AddWithValue("@VLRBRUTO", Convert.ToDecimal(_strNota.dBruto))
                .AddWithValue("@VLRICMS", dIcms)
                ' The total is parsed from the label text with the current culture, so the label
                ' must hold a number in the form FormatDec writes it.
                .AddWithValue("@VLRNOTA", Convert.ToDecimal(VlrTotalLabel.Text))
                .AddWithValue("@VLRIPI", Convert.ToDecimal(_strNota.IpiAmount))
                .AddWithValue("@VLRDESCONTOGERAL", Convert.ToDecimal(_strNota.dDescGeral))
                .AddWithValue("@VLRREPASSE", Convert.ToDecimal(_strNota.dRepasse))
                .AddWithValue("@VLRLIQUIDO", Convert.ToDecimal(_strNota.dLiquido))
                .AddWithValue("@VLRDESCONTO", Convert.ToDecimal(_strNota.dDescPro))
                .AddWithValue("@VLRBASERETIDA", Convert.ToDecimal(_strNota.dBaseIcms))
                .AddWithValue("@VLRISENTO", dIsento)
                .AddWithValue("@VLRSUBSTITUICAO", Convert.ToDecimal(_strNota.dSubstituicao))
                .AddWithValue("@VLRSUBSTITUIDO", Convert.ToDecimal(_strNota.dSubstituido))
                .AddWithValue("@VLROUTROS", Convert.ToDecimal(_strNota.dOutros))
                .AddWithValue("@CODFRETE", ModeloFreteTextBox.Text.Trim)
                .AddWithValue("@VLRFRETE", Convert.ToDecimal(_strNota.dFrete))
                .AddWithValue("@DTAEMISSAO", _oData.CToS(EmissaoMaskedTextBox.Text.Trim))
                .AddWithValue("@DTAHRANOTA", _oData.CToS(DataMaskedTextBox.Text.Trim))
                .AddWithValue("@NROCFOP", CfopTextBox.Text.Trim)
                .AddWithValue("@NRONOTA", NotaTextBox.Text.Trim)
                .AddWithValue("@NRONOTAANT", sNroNotaAnt)
                ' A Date can never be null, and Nothing here means DateTime.MinValue. The default
                ' value is therefore sent as DBNull, and so is a caller's explicit MinValue.
                If sDtaNotaAnt = Nothing Then
                    .AddWithValue("@DTAHRAANT", DBNull.Value)
                Else
                    .AddWithValue("@DTAHRAANT", sDtaNotaAnt)
                End If
                .AddWithValue("@NROSERIE", SerieTextBox.Text.Trim)
                .AddWithValue("@NROMODELO", ModeloTextBox.Text.Trim)
                .AddWithValue("@UFNOTA", UFComboBox.Text.Trim)
                ' Rows(0) needs at least one product row and an IDENOTA column. After
                ' Limpatela(True) the grid has neither, so this throws, and the handler below shows
                ' it and rethrows it.
                .AddWithValue("@IDENOTA", ProdutoNotaDataGridView.Rows(0).Cells("IDENOTA").Value)
                .AddWithValue("@QTAITENS", Convert.ToDecimal(QtdeLabel.Text.Trim))
                .AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)
                .AddWithValue("@QTAPRODUTO", Convert.ToDecimal(ItensLabel.Text.Trim))
                .AddWithValue("@CODLOJA", _sCodLoja)

                'Transportadora
                .AddWithValue("@DSCADICIONAL", IIf(Trim(DadosTextBox.Text) = String.Empty, DBNull.Value, Trim(DadosTextBox.Text)))
                ' Optional transport text fields send DBNull.Value when blank and the trimmed text
                ' otherwise. IIf returns Object, so either value can be passed to AddWithValue.
                .AddWithValue("@DSCENDERECOTRANS", IIf(Trim(EndTransTextBox.Text) = String.Empty, DBNull.Value, Trim(EndTransTextBox.Text)))
                .AddWithValue("@DSCFANTASIATRANS", IIf(Trim(RazaoTransTextBox.Text) = String.Empty, DBNull.Value, Trim(RazaoTransTextBox.Text)))
                .AddWithValue("@DSCINSCRICAOTRANS", IIf(Trim(InscricaoTransTextBox.Text) = String.Empty, DBNull.Value, Trim(InscricaoTransTextBox.Text)))
                .AddWithValue("@DSCMARCATRANS", IIf(Trim(MarcaTextBox.Text) = String.Empty, DBNull.Value, Trim(MarcaTextBox.Text)))
                .AddWithValue("@DSCMUNICIPIOTRANS", IIf(Trim(MunTransTextBox.Text) = String.Empty, DBNull.Value, Trim(MunTransTextBox.Text)))
                ' Unlike the surrounding fields, the electronic key is always sent as text, so a
                ' blank box is stored as an empty string rather than DBNull.
                .AddWithValue("@KEYELETRONICA", Trim(DanfeTextBox.Text))
                .AddWithValue("@NROCNPJTRANS", IIf(Trim(CnpjCpfTransTextBox.Text) = String.Empty, DBNull.Value, Trim(CnpjCpfTransTextBox.Text)))
                .AddWithValue("@NROTRANS", IIf(Trim(NumeroTextBox.Text) = String.Empty, DBNull.Value, Trim(NumeroTextBox.Text)))
                .AddWithValue("@PLCVEICULO", IIf(Trim(PlacaTextBox.Text) = String.Empty, DBNull.Value, Trim(PlacaTextBox.Text)))
                ' The empty test here can no longer succeed, because the steps above already
                ' replaced blank quantity, weights and freight with "0".
                .AddWithValue("@QTATRANS", IIf(Trim(QtdeTextBox.Text) = String.Empty, DBNull.Value, Convert.ToDecimal(QtdeTextBox.Text)))
                .AddWithValue("@QTAPESOLIQUIDO", IIf(Trim(PesoLiquidoTextBox.Text) = String.Empty, DBNull.Value, Convert.ToDecimal(PesoLiquidoTextBox.Text)))
                .AddWithValue("@QTAPESOBRUTO", IIf(Trim(PesoBrutoTextBox.Text) = String.Empty, DBNull.Value, Convert.ToDecimal(PesoBrutoTextBox.Text)))
                .AddWithValue("@UFTRANS", IIf(Trim(UfVeiculoComboBox.Text) = String.Empty, DBNull.Value, Trim(UfVeiculoComboBox.Text)))
                .AddWithValue("@UFENDERECO", IIf(Trim(UfEndComboBox.Text) = String.Empty, DBNull.Value, Trim(UfEndComboBox.Text)))
                .AddWithValue("@VLRFRETETRANS", IIf(Trim(FreteTransTextBox.Text) = String.Empty, DBNull.Value, Convert.ToDecimal(FreteTransTextBox.Text)))

            End With

        Catch ex As Exception
            ' Errors are shown here and then rethrown, so the caller runs no save with the parameters
            ' half filled. The caption uses _sProc.
            MessageBox.Show(Me, ex.Message, "Erro " & _sProc, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A bare Throw rethrows the same exception with its original stack trace, so the
            ' caller sees where the failing conversion or grid access happened.
            Throw
        End Try

    End Sub
#End Region

End Class
