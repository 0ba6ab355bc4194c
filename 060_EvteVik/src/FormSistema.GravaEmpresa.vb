' Collects the store's edited settings from the system form into one block of text that
' GravaEmpresa returns to its caller. For each setting, Alterou is asked whether the on-screen
' value differs from the stored one. Only when it does is the line built by LandeZaOn.GravaConfig
' appended, using the same section, key and value plus ProPublicas.sCodLoja and ProPublicas.sUser.
' Nothing here runs the returned text. The invoice-number setting is the exception to pure text
' building: it reads the database through _oAdo and _oComando, may ask the user to confirm, and
' logs an occurrence at once through Util.Registra_Ocor.
Imports System.Text
Imports Conexao
Imports Conexao.StringFuncoes
Imports System.Xml
Imports Auxiliares
Imports Auxiliares.Validacao
Imports Almevik
Imports EvteVik.Alteradores
Imports EvteVik.Gravadores
Imports System.ServiceModel
Imports Conexao.Util
Imports Sped.SpedFiscal

Partial Public Class FormSistema
    Inherits Form


#Region "GravaEmpresa"
    ''' <summary>
    ''' Returns the accumulated configuration lines in the order the blocks below appear, one
    ''' AppendLine per changed setting. An unchanged setting adds nothing. Callers must execute or
    ''' discard the text themselves. Besides reading controls, the method writes back to
    ''' TextBoxFechamentoAutomatico and TEditDuracaoTelaLogin when it normalizes their values. It
    ''' may also show message boxes and record an occurrence during the invoice-number check.
    ''' </summary>
    Private Function GravaEmpresa() As String
        Try
            ' Holds every line to be returned. Each AppendLine ends its item with a new line, so
            ' each statement stays separate even when GravaConfig returns text without a
            ' terminator.
            Dim sSql As New StringBuilder()
            Dim sSqlTemp As String
            ' Stays empty, as initialized, unless the combo selection maps to a type code below.
            Dim sFidelTipo = New String("")
            ' Scratch value shared by the option-button settings. It is rewritten before each of
            ' its uses.
            Dim sOpcao = New String("")
            ' Only meaningful inside the invoice-number check, where it records whether the new
            ' number was accepted.
            Dim bContinuar As Boolean
            ' Used by the two invoice queries. It is replaced with a new table between them.
            Dim dtNota As New DataTable

            ' Alterou receives exactly the section, key, third argument, empty fourth argument and
            ' value that GravaConfig gets next. The check and the write must stay identical,
            ' otherwise a change could be detected on one entry and saved to another, or compared
            ' with one value and stored as another. Trim on both sides means spaces around the
            ' text never count as a change.
            If Alterou("ATENDIMENTO", "F6 ALTERAR COM BROWSE", 1, "", F6AlteraTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ATENDIMENTO", "F6 ALTERAR COM BROWSE", 1, "", F6AlteraTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("ATENDIMENTO", "Multiplo", 1, "", MultAtendTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ATENDIMENTO", "Multiplo", 1, "", MultAtendTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The change check uses the trimmed text as typed, but the stored value is
            ' upper-cased. Example: typing "f2 " compares "f2" and stores "F2".
            If Alterou("ATENDIMENTO", "PRIMEIRA TECLA ORCAMENTO", 1, "", TextBoxPrimTeclaOrc.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ATENDIMENTO", "PRIMEIRA TECLA ORCAMENTO", 1, "", TextBoxPrimTeclaOrc.Text.Trim.ToUpper, ProPublicas.sUser))
            End If

            ' Like most settings here, the value is stored as free text with no format or
            ' existence check in this method.
            If Alterou("Arquivo Texto", "Principal", 1, "", PrincipalTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Arquivo Texto", "Principal", 1, "", PrincipalTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' Paths are saved as typed after Trim. Nothing here checks that the folder or the
            ' executable exists.
            If Alterou("Boleto", "Diretorio", 1, "", BoletoDiretorioTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Boleto", "Diretorio", 1, "", BoletoDiretorioTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Boleto", "Executavel", 1, "", BoletoExecutavelTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Boleto", "Executavel", 1, "", BoletoExecutavelTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Sequence values are kept as text. A non-numeric entry is saved as it stands because
            ' no conversion happens in this method.
            If Alterou("Boleto", "CAIXA SEQUENCIA", 1, "", CaixaSequenciaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Boleto", "CAIXA SEQUENCIA", 1, "", CaixaSequenciaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Boleto", "ESCRITORIO SEQUENCIA", 1, "", EscritorioSequenciaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Boleto", "ESCRITORIO SEQUENCIA", 1, "", EscritorioSequenciaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The value is written as typed. Unlike the automatic-closing flag further down, it is
            ' not normalized to a fixed set of letters.
            If Alterou("CADASTRO PRODUTO", "FORCA LINHA", 1, "", ForcaLinhaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CADASTRO PRODUTO", "FORCA LINHA", 1, "", ForcaLinhaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Closeup", "Codigo Rede", 1, "", codigoredeTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Closeup", "Codigo Rede", 1, "", codigoredeTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Closeup", "Codigo Filial", 1, "", codigofilialTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Closeup", "Codigo Filial", 1, "", codigofilialTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The settings in this group use the section string "COMISSAO" in upper case, and each
            ' one repeats that string in both calls.
            If Alterou("COMISSAO", "COMISSAO SOBRE PROMOCAO", 1, "", ComissaoSobrePromocaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "COMISSAO SOBRE PROMOCAO", 1, "", ComissaoSobrePromocaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "DATA DA VENDA EM CARTAO", 1, "", DataVendaCartaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "DATA DA VENDA EM CARTAO", 1, "", DataVendaCartaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "DIFERENCIADA PELO DESCONTO", 1, "", DiferenciadaPeloDescontoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "DIFERENCIADA PELO DESCONTO", 1, "", DiferenciadaPeloDescontoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "ENDERECO DE PRODUTO", 1, "", EnderecoProdutoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "ENDERECO DE PRODUTO", 1, "", EnderecoProdutoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "FORMAS DE PAGAMENTO", 1, "", FormadePagamentoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "FORMAS DE PAGAMENTO", 1, "", FormadePagamentoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "PRODUTO x QUANTIDADE", 1, "", ProdutoQuantidadeTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "PRODUTO x QUANTIDADE", 1, "", ProdutoQuantidadeTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "TAXA DA VENDA EM CARTAO", 1, "", TaxadeVendaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "TAXA DA VENDA EM CARTAO", 1, "", TaxadeVendaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COMISSAO", "RESPONSAVEL POR TOTAL", 1, "", ResponsavelPorTotalTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COMISSAO", "RESPONSAVEL POR TOTAL", 1, "", ResponsavelPorTotalTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The section here is written "Comissao" rather than "COMISSAO". Strings are passed
            ' exactly as written, so any case handling is up to Alterou and GravaConfig.
            If Alterou("Comissao", "Margem de Produto", 1, "", ComissaoMargemTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Comissao", "Margem de Produto", 1, "", ComissaoMargemTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The purchase flags are stored as whatever text the user typed, for example "S", "N"
            ' or anything else. There is no normalization here.
            If Alterou("Compra", "Soma Ipi Custo", 1, "", ComprasSomaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Soma Ipi Custo", 1, "", ComprasSomaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Compra", "Debita Icms Custo", 1, "", ComprasDebitoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Debita Icms Custo", 1, "", ComprasDebitoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Compra", "Orcamento", 1, "", CpaOrcTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Orcamento", 1, "", CpaOrcTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Compra", "Historico", 1, "", CpaHisTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Historico", 1, "", CpaHisTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Compra", "Verifica Historico", 1, "", VerificaHistoricoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Verifica Historico", 1, "", VerificaHistoricoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Compra", "Relatorio Arquivo Texto", 1, "", RelArqTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Relatorio Arquivo Texto", 1, "", RelArqTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Compra", "Forca Sugestao", 1, "", ForcaSugTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Forca Sugestao", 1, "", ForcaSugTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Compra", "Cadastro Recepcao", 1, "", CadastroRecepcaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compra", "Cadastro Recepcao", 1, "", CadastroRecepcaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' For combo boxes the Text property is saved, not the selected index. In an editable
            ' combo, typed text that is not in the list is therefore stored too.
            If Alterou("COLETOR", "LayOut Saida", 1, "", ColetorSaidaComboBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COLETOR", "LayOut Saida", 1, "", ColetorSaidaComboBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("COLETOR", "LayOut Entrada", 1, "", ColetorEntradaComboBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "COLETOR", "LayOut Entrada", 1, "", ColetorEntradaComboBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Compras", "Estoque no TXT", 1, "", ComprasEstoqueTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compras", "Estoque no TXT", 1, "", ComprasEstoqueTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("Compras", "Preco no TXT", 1, "", ComprasPrecoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compras", "Preco no TXT", 1, "", ComprasPrecoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Compras", "Extensao do TXT", 1, "", ComprasExtensaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Compras", "Extensao do TXT", 1, "", ComprasExtensaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Series and model are saved as ordinary settings. The invoice check below reads them
            ' from the text boxes, not from these stored values, so it sees the new entries even
            ' before the returned text is executed.
            If Alterou("Convenio", "SERIE", 1, "", SerieTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Convenio", "SERIE", 1, "", SerieTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Convenio", "MODELO", 1, "", ModeloTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Convenio", "MODELO", 1, "", ModeloTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The invoice-number setting line is appended whenever the value changed. This happens
            ' before the duplicate checks and does not depend on the user's answer to the prompts
            ' below.
            If Alterou("Convenio", "Nota Fiscal", 1, "", ConvenioNotaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Convenio", "Nota Fiscal", 1, "", ConvenioNotaTextBox.Text.Trim, ProPublicas.sUser))

                ' The database checks run only when number, model and series are all filled and
                ' the number differs from _sNota. Example: _sNota "100" and a typed "100" skip the
                ' queries entirely. An empty model leaves only the setting line.
                If ConvenioNotaTextBox.Text.Trim <> String.Empty AndAlso
                    ModeloTextBox.Text.Trim <> String.Empty AndAlso
                    SerieTextBox.Text.Trim <> String.Empty AndAlso
                    Not _sNota = ConvenioNotaTextBox.Text.Trim Then
                    ' Every branch below assigns bContinuar. Starting at False keeps the path
                    ' explicit.
                    bContinuar = False
                    Dim iNota As Integer
                    ' Convert.ToInt32 throws FormatException for a non-numeric series such as
                    ' "A1". The Catch at the end then discards every line gathered so far.
                    _oComando.CommandText = StringConexao.VerificaNfeMax(ProPublicas.sCodLoja,
                                                                         Convert.ToInt32(SerieTextBox.Text.Trim),
                                                                         ModeloTextBox.Text.Trim)

                    ' iNota is the highest number registered for this store, series and model. It
                    ' is 0 when GenericReadSql returns False or yields no rows, and then any typed
                    ' number of zero or more passes the "smaller than last" test.
                    iNota = If(_oAdo.GenericReadSql(dtNota, _oComando, "NFE") AndAlso dtNota.Rows.Count > 0,
                            CInt(dtNota.Rows(0)("NRO_NFE")),
                            0)

                    ' Gives the existence query a new, empty table, so the Rows.Count tested below
                    ' reflects only that second read.
                    dtNota = New DataTable
                    ' The same command object is reused. Only its CommandText changes, now to look
                    ' up the typed number for the same store, series and model.
                    _oComando.CommandText = StringConexao.VerificaNfe(ProPublicas.sCodLoja,
                                                                      ConvenioNotaTextBox.Text.Trim,
                                                                      Convert.ToInt32(SerieTextBox.Text.Trim),
                                                                      ModeloTextBox.Text.Trim)
                    ' Existence is tested first, and only a number that is not found is compared
                    ' with iNota. Example with highest 150: typed 150 exists and triggers the
                    ' first prompt; typed 120, absent, triggers the second prompt; typed 151
                    ' continues without asking.
                    If _oAdo.GenericReadSql(dtNota, _oComando, "NFE") AndAlso dtNota.Rows.Count > 0 Then
                        ' The default button is Button2 (No), so pressing Enter declines. Only an
                        ' explicit Yes accepts an existing number.
                        bContinuar = MessageBox.Show(Me, "Nota Já Existente no Banco de Dados. Continua?",
                                                     "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                                     MessageBoxDefaultButton.Button2) = DialogResult.Yes
                    ElseIf Convert.ToInt32(ConvenioNotaTextBox.Text.Trim) < iNota Then
                        bContinuar = MessageBox.Show(Me, "Nota Informada Menor do que a Ultima Registrada no Banco. Continue?",
                                                     "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                                     MessageBoxDefaultButton.Button2) = DialogResult.Yes
                    Else
                        ' The number is new and not below the last registered one, so no
                        ' confirmation is needed.
                        bContinuar = True
                    End If

                    ' When declined, no number-update line is added and no occurrence is logged.
                    ' The setting line appended above stays in the returned text.
                    If bContinuar Then
                        ' The update line goes after the setting line. The number is passed as
                        ' text, the series as an integer, and the literal "Q" is passed as given.
                        sSql.AppendLine(StringConexao.AtuNfe(ConvenioNotaTextBox.Text.Trim,
                                                             ProPublicas.sCodLoja,
                                                             "Q",
                                                             Convert.ToInt32(SerieTextBox.Text.Trim),
                                                             ModeloTextBox.Text.Trim))
                        ' Registra_Ocor is called immediately rather than appended to the returned
                        ' text. The occurrence is therefore recorded even if the caller never runs
                        ' the script or a later conversion throws. Its date comes from drEmpresa's
                        ' DTA_FATURAMENTO through _oData.DToS.
                        Util.Registra_Ocor("Iniciou nfe: " & ConvenioNotaTextBox.Text.Trim &
                                           " Serie: " & SerieTextBox.Text.Trim &
                                           " Modelo: " & ModeloTextBox.Text.Trim & "!",
                                           _oData.DToS(drEmpresa("DTA_FATURAMENTO")),
                                           ProPublicas.sCodLoja,
                                           "6",
                                           ProPublicas.sCodLoja,
                                           ProPublicas.sUser)
                    End If
                End If
            End If
            ' The remaining settings are processed whatever the outcome of the invoice check.
            If Alterou("Convenio", "DESPESAS", 1, "", DespesasTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Convenio", "DESPESAS", 1, "", DespesasTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("CURVAS - CLIENTES", "Valores", 1, "", CurvasValoresTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CURVAS - CLIENTES", "Valores", 1, "", CurvasValoresTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Each key here is paired with the text box named in its own two calls. Edit both
            ' calls together when changing which control feeds a key.
            If Alterou("Custo", "Custo Ponderado", 1, "", CustoCfopTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Custo", "Custo Ponderado", 1, "", CustoCfopTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Custo", "CFOP Bonificado", 1, "", CustoPonderadoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Custo", "CFOP Bonificado", 1, "", CustoPonderadoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The discount limits are stored as text. No numeric range is enforced in this method.
            If Alterou("DESCONTO", "Limitador de Desconto Sobre Custo", 1, "", DescSobreCustoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "DESCONTO", "Limitador de Desconto Sobre Custo", 1, "", DescSobreCustoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("DESCONTO", "Margem Sobre Custo", 1, "", DescMargemTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "DESCONTO", "Margem Sobre Custo", 1, "", DescMargemTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("DESCONTO", "Exeto para Linhas", 1, "", DescLinhaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "DESCONTO", "Exeto para Linhas", 1, "", DescLinhaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Day counts are saved as text. A blank box stores an empty value if it differs from
            ' the stored one.
            If Alterou("Duracao", "Dias Para Vencer", 1, "", DuracaoVencerTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Duracao", "Dias Para Vencer", 1, "", DuracaoVencerTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Duracao", "Dias Vencidos", 1, "", DuracaoVencidosTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Duracao", "Dias Vencidos", 1, "", DuracaoVencidosTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' This setting passes 2 as the third argument instead of 1, in both calls. A change to
            ' it must keep Alterou and GravaConfig in step.
            If Alterou("Etiqueta", "Saida da Impressora", 2, "", EtiquetaSaidaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Etiqueta", "Saida da Impressora", 2, "", EtiquetaSaidaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Etiqueta", "Debug", 2, "", TraceEtqTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Etiqueta", "Debug", 2, "", TraceEtqTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The key is the literal "001", used for both the before-closing and the after-closing
            ' section.
            If Alterou("EXECUTAR ANTES DO FECHAMENTO", "001", 1, "", FechamentoAntesTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXECUTAR ANTES DO FECHAMENTO", "001", 1, "", FechamentoAntesTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("EXECUTAR APOS FECHAMENTO", "001", 1, "", FechamentoDepoisTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXECUTAR APOS FECHAMENTO", "001", 1, "", FechamentoDepoisTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("EXPEDICAO", "QUANTIDADE", 1, "", ExpQtdTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXPEDICAO", "QUANTIDADE", 1, "", ExpQtdTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("EXPEDICAO", "DESCRICAO TECNICA", 1, "", ExpDescricaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXPEDICAO", "DESCRICAO TECNICA", 1, "", ExpDescricaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("EXPEDICAO", "ESPECIAL", 1, "", EspecialTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXPEDICAO", "ESPECIAL", 1, "", EspecialTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("EXPEDICAO", "RELATORIOOBS", 1, "", RelObsTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "EXPEDICAO", "RELATORIOOBS", 1, "", RelObsTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' This group passes Text without Trim. Leading or trailing spaces count as a change
            ' and are stored as typed.
            If Alterou("FEBRAFAR", "NOME DA REDE", 1, "", TextBoxFFNomeRede.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FEBRAFAR", "NOME DA REDE", 1, "", TextBoxFFNomeRede.Text, ProPublicas.sUser))
            End If
            If Alterou("FEBRAFAR", "LAYOUT", 1, "", TextBoxFFLayout.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FEBRAFAR", "LAYOUT", 1, "", TextBoxFFLayout.Text, ProPublicas.sUser))
            End If
            If Alterou("FEBRAFAR", "NOME DO ARQUIVO", 1, "", TextBoxFFNomeArquivo.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FEBRAFAR", "NOME DO ARQUIVO", 1, "", TextBoxFFNomeArquivo.Text, ProPublicas.sUser))
            End If
            If Alterou("FEBRAFAR", "DIRETORIO DESTINO DO ARQUIVO GERADO", 1, "", TextBoxFFDiretorioDestino.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FEBRAFAR", "DIRETORIO DESTINO DO ARQUIVO GERADO", 1, "", TextBoxFFDiretorioDestino.Text, ProPublicas.sUser))
            End If
            ' The e-mail value is stored trimmed, with no address validation in this method.
            If Alterou("FECHAMENTO", "EMAIL", 1, "", EmailTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FECHAMENTO", "EMAIL", 1, "", EmailTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The change is detected on the raw trimmed text, before normalization to S or N.
            If Alterou("FECHAMENTO", "AUTOMATICO", 1, "", TextBoxFechamentoAutomatico.Text.Trim) Then

                ' Normalizes the box to "S" or "N" and shows the result. Example: " s" becomes
                ' "S", while "yes" or a blank becomes "N". If "N" is already stored and the user
                ' typed "x", Alterou reports a change and "N" is written again.
                TextBoxFechamentoAutomatico.Text = TextBoxFechamentoAutomatico.Text.Trim.ToUpper
                If TextBoxFechamentoAutomatico.Text <> "S" Then
                    TextBoxFechamentoAutomatico.Text = "N"
                End If
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FECHAMENTO", "AUTOMATICO", 1, "", TextBoxFechamentoAutomatico.Text, ProPublicas.sUser))
            End If

            '// FIDELIDADE 
            If FidelidadeComboBox.Text.Trim <> String.Empty Then
                ' Index 1 maps to "2" and index 2 maps to "3". Index 0, or -1 for typed text not
                ' in the list, leaves sFidelTipo empty.
                Select Case FidelidadeComboBox.SelectedIndex
                    Case 1 '// SOFTPLUS
                        sFidelTipo = "2"

                    Case 2 '// AUTOMACIA
                        sFidelTipo = "3"

                End Select
            Else
                ' A blank combo means an empty type. Alterou then compares empty with the stored
                ' value, so clearing the combo can produce a write of an empty type.
                sFidelTipo = String.Empty
            End If

            ' The saved value is the derived code, not the combo text.
            If Alterou("FIDELIDADE", "TIPO", 1, "", sFidelTipo) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "TIPO", 1, "", sFidelTipo, ProPublicas.sUser))
            End If
            If Alterou("FIDELIDADE", "Pasta", 1, "", PathFidelTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "Pasta", 1, "", PathFidelTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("FIDELIDADE", "BANDEIRA", 1, "", BandeiraTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "BANDEIRA", 1, "", BandeiraTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("FIDELIDADE", "CODIGO", 1, "", CodFidelTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "CODIGO", 1, "", CodFidelTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("FIDELIDADE", "CUPOM", 1, "", CupomFidelTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "CUPOM", 1, "", CupomFidelTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The address is stored trimmed. No format check is made here.
            If Alterou("FIDELIDADE", "URL", 1, "", UrlFidelidadeTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "FIDELIDADE", "URL", 1, "", UrlFidelidadeTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Filtro", "Setor", 1, "", FiltroSetorTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Filtro", "Setor", 1, "", FiltroSetorTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Note the section spelled "Geral" here and "GERAL" in the next two blocks. Each block
            ' uses its own spelling in both calls.
            If Alterou("Geral", "Descricao Tecnica", 1, "", TecnicaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "Descricao Tecnica", 1, "", TecnicaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("GERAL", "DURACAO", 1, "", DuracaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "DURACAO", 1, "", DuracaoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("GERAL", "DURACAO TELA LOGIN", 1, "", TEditDuracaoTelaLogin.Text.Trim) Then
                ' Values that IXROVELStrToInt reads as zero or negative are stored as "0". Example:
                ' "-5" is saved as "0". Otherwise the box text is saved as it stands, without
                ' Trim.
                If objAUX.IXROVELStrToInt(TEditDuracaoTelaLogin.Text) <= 0 Then TEditDuracaoTelaLogin.Text = "0"
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "GERAL", "DURACAO TELA LOGIN", 1, "", TEditDuracaoTelaLogin.Text, ProPublicas.sUser))
            End If
            ' The flag text is stored as typed after Trim.
            If Alterou("Geral", "IDENTIFICA CPF", 1, "", IdentificaCFPTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "IDENTIFICA CPF", 1, "", IdentificaCFPTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Geral", "POSOLOGIA COM DURACAO", 1, "", PosologiaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "POSOLOGIA COM DURACAO", 1, "", PosologiaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Geral", "QT CUPOM PRZ", 1, "", QtCupomTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "QT CUPOM PRZ", 1, "", QtCupomTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Geral", "Identifica Saldo", 1, "", IdentificaSaldoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "Identifica Saldo", 1, "", IdentificaSaldoTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Geral", "Informa Lote", 1, "", GeralLoteTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "Informa Lote", 1, "", GeralLoteTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Geral", "Buscacep", 1, "", BuscaCepTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Geral", "Buscacep", 1, "", BuscaCepTextBox.Text.Trim, ProPublicas.sUser))
            End If

            '// CALRELIA
            If CalreliaXmlRadioButton.Checked Then
                ' Either option button yields a fixed code. XML gives "1".
                sOpcao = "1" '// XML
            ElseIf CalreliaJsonRadioButton.Checked Then
                sOpcao = "2" '// JSON
            Else
                ' With neither button checked the code falls back to "1", the same as the XML
                ' choice. A missing selection therefore never stores an empty value.
                sOpcao = "1" '// XML
            End If
            ' The code, not a button caption, is compared and stored.
            If Alterou("CALRELIA", "COMUNICACAO", 1, "", sOpcao) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CALRELIA", "COMUNICACAO", 1, "", sOpcao, ProPublicas.sUser))
            End If
            If Alterou("CALRELIA", "URL", 1, "", CalreliaURLTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CALRELIA", "URL", 1, "", CalreliaURLTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' This group again uses untrimmed Text, so surrounding spaces are significant both in
            ' the check and in the stored value.
            If Alterou("IMSHEALTH", "Codigo ImsHealth", 1, "", codigoimsTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Codigo ImsHealth", 1, "", codigoimsTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Codigo Cliente", 1, "", codigoclienteTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Codigo Cliente", 1, "", codigoclienteTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Delivery", 1, "", DeliveryTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Delivery", 1, "", DeliveryTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Diretorio Arquivo Produto", 1, "", DiretorioProdTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Produto", 1, "", DiretorioProdTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Diretorio Arquivo Venda", 1, "", DiretorioVdaTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Venda", 1, "", DiretorioVdaTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Diretorio Arquivo Cliente", 1, "", DiretorioCliTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Cliente", 1, "", DiretorioCliTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Diretorio Arquivo Compra", 1, "", DiretorioCpaTextBox.Text) Then
                ' The key is written here as it stands in this call. Both calls must name the same
                ' key for the change check to refer to the stored entry.
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo compra", 1, "", DiretorioCpaTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "Diretorio Arquivo Estoque", 1, "", DiretorioEstTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Estoque", 1, "", DiretorioEstTextBox.Text, ProPublicas.sUser))
            End If

            If Alterou("IMSHEALTH", "Diretorio Arquivo pEDIDO", 1, "", DiretorioPedTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Pedido", 1, "", DiretorioPedTextBox.Text, ProPublicas.sUser))
            End If

            If Alterou("IMSHEALTH", "Diretorio Arquivo Entrada", 1, "", DiretorioEntTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "Diretorio Arquivo Entrada", 1, "", DiretorioEntTextBox.Text, ProPublicas.sUser))
            End If

            If Alterou("IMSHEALTH", "FTP", 1, "", ftpimshealtTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "FTP", 1, "", ftpimshealtTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "USUARIO", 1, "", UsuarioimshealtTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "USUARIO", 1, "", UsuarioimshealtTextBox.Text, ProPublicas.sUser))
            End If
            If Alterou("IMSHEALTH", "SENHA", 1, "", SenhaimshealtTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IMSHEALTH", "SENHA", 1, "", SenhaimshealtTextBox.Text, ProPublicas.sUser))
            End If
            ' Untrimmed Text is used here too.
            If Alterou("IDENTIFICACAO", "FORCA CADASTRO", 1, "", ForcaCadastroTextBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "IDENTIFICACAO", "FORCA CADASTRO", 1, "", ForcaCadastroTextBox.Text, ProPublicas.sUser))
            End If

            ' The combo's displayed text is saved untrimmed, including any value typed into it.
            If Alterou("INVENTARIO", "Arquivo Externo", 1, "", ArqExternoInvComboBox.Text) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INVENTARIO", "Arquivo Externo", 1, "", ArqExternoInvComboBox.Text, ProPublicas.sUser))
            End If

            If Alterou("INVENTARIO", "CODIGO ALTERNATIVO", 1, "", InvCodAltTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "INVENTARIO", "CODIGO ALTERNATIVO", 1, "", InvCodAltTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' These values are trimmed, unlike the untrimmed group above.
            If Alterou("LINKEDFARMA", "PATH", 1, "", PathLinkedTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "LINKEDFARMA", "PATH", 1, "", PathLinkedTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("LINKEDFARMA", "FTP", 1, "", FTPLinkedTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "LINKEDFARMA", "FTP", 1, "", FTPLinkedTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("LINKEDFARMA", "USUARIO", 1, "", UsuarioLinkedTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "LINKEDFARMA", "USUARIO", 1, "", UsuarioLinkedTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("LINKEDFARMA", "SENHA", 1, "", SenhaLinkedTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "LINKEDFARMA", "SENHA", 1, "", SenhaLinkedTextBox.Text.Trim, ProPublicas.sUser))
            End If


            ' "Coluna Imposto" is also used under the "Rentabilidade" section further down. They
            ' are separate entries fed by different boxes.
            If Alterou("Lucratividade", "Coluna Imposto", 1, "", ColunaImpostoLucroTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Lucratividade", "Coluna Imposto", 1, "", ColunaImpostoLucroTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Milhas", "IDENTIFICA", 1, "", IdentificaMilhasTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Milhas", "IDENTIFICA", 1, "", IdentificaMilhasTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("NOTA FISCAL", "Dados Especiais", 1, "", DadosEspecialTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "NOTA FISCAL", "Dados Especiais", 1, "", DadosEspecialTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' sOpcao is shared by several settings and is reassigned right before each use. Any new
            ' block that reads it must set it first, or it will save the previous setting's value.
            If SimSelCFOPRadioButton.Checked Then
                sOpcao = "S"

            Else
                sOpcao = "N"
            End If

            ' sOpcao is always "S" or "N" here. The stored flag only ever takes those two values
            ' from this form.
            If Alterou("NOTA FISCAL", "SELECIONA CFOP", 1, "", sOpcao) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "NOTA FISCAL", "SELECIONA CFOP", 1, "", sOpcao, ProPublicas.sUser))
            End If

            If Alterou("NOTA FISCAL", "Dados do Dependente", 1, "", DepNotaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "NOTA FISCAL", "Dados do Dependente", 1, "", DepNotaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("NOTA FISCAL", "Pedido Dadosadicionais", 1, "", PedAdicTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "NOTA FISCAL", "Pedido Dadosadicionais", 1, "", PedAdicTextBox.Text.Trim, ProPublicas.sUser))
            End If


            If Alterou("NOTA FISCAL", "Observacao Dadosadicionais", 1, "", ObsAdicTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "NOTA FISCAL", "Observacao Dadosadicionais", 1, "", ObsAdicTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("ORCAMENTO", "QUANTIDADE DE VIAS", 1, "", QuantidadesViasTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ORCAMENTO", "QUANTIDADE DE VIAS", 1, "", QuantidadesViasTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("ORCAMENTO", "RELATORIO ORCAMENTOS", 1, "", RelOrcTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "ORCAMENTO", "RELATORIO ORCAMENTOS", 1, "", RelOrcTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' Reassigned from this button pair, so the value computed for the CFOP setting is not
            ' carried over.
            If SimPbmRadioButton.Checked Then
                sOpcao = "S"

            Else
                sOpcao = "N"
            End If

            ' A checked button stores "S". Any other state, including the other button, stores
            ' "N".
            If Alterou("PBM", "MARCA PRODUTOS", 1, "", sOpcao) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PBM", "MARCA PRODUTOS", 1, "", sOpcao, ProPublicas.sUser))
            End If

            ' Stored as text. This method does not convert it to a number.
            If Alterou("PROMOCAO", "QUANTIDADE", 1, "", QuantidadeTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PROMOCAO", "QUANTIDADE", 1, "", QuantidadeTextBox.Text.Trim, ProPublicas.sUser))
            End If

            If Alterou("PSICO", "CONTROLE", 1, "", ControleTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PSICO", "CONTROLE", 1, "", ControleTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("PSICO", "VALIDA RECEITA", 1, "", ValidaReceitaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "PSICO", "VALIDA RECEITA", 1, "", ValidaReceitaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Uses 2 as the third argument, matched in both calls, like the label settings above.
            If Alterou("Recepcao", "Identificacao Com Codigo", 2, "", RecepcaoIdentificaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Identificacao Com Codigo", 2, "", RecepcaoIdentificaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Valor Com Substituicao", 1, "", AtuValSubsTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Valor Com Substituicao", 1, "", AtuValSubsTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Valor Com IPI", 1, "", AtuValIpiTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Valor Com IPI", 1, "", AtuValIpiTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Valor Com Desconto", 1, "", AtuValDescTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Valor Com Desconto", 1, "", AtuValDescTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The FCP choices are stored as typed after Trim, like the other reception flags.
            If Alterou("Recepcao", "Atualiza Valor Com FCP", 1, "", ValorFCPTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Valor Com FCP", 1, "", ValorFCPTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Custo Com Substituicao", 1, "", AtuPmuSubsTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Custo Com Substituicao", 1, "", AtuPmuSubsTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Custo Com IPI", 1, "", AtuPmuIpiTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Custo Com IPI", 1, "", AtuPmuIpiTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Custo Com Desconto", 1, "", AtuPmuDescTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Custo Com Desconto", 1, "", AtuPmuDescTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Recepcao", "Atualiza Custo Com FCP", 1, "", CustoFCPTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Recepcao", "Atualiza Custo Com FCP", 1, "", CustoFCPTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The message text is stored trimmed. Inner spacing and line breaks in the box are
            ' kept.
            If Alterou("CHECK-OUT", "MENSAGEM PRODUTO PERTENCE AO ORCAMENTO", 1, "", TextBoxEmpresa5_msgprodpertorc.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "CHECK-OUT", "MENSAGEM PRODUTO PERTENCE AO ORCAMENTO", 1, "", TextBoxEmpresa5_msgprodpertorc.Text.Trim, ProPublicas.sUser))
            End If

            '//Relatorio
            If Alterou("Relatorio", "ColPra102", 1, "", ColPra102TextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Relatorio", "ColPra102", 1, "", ColPra102TextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("Relatorio", "Avaliacao", 1, "", AvaliacaoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Relatorio", "Avaliacao", 1, "", AvaliacaoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' //Rentabilidade
            If Alterou("Rentabilidade", "Coluna Imposto", 1, "", ColunaImpostoTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Rentabilidade", "Coluna Imposto", 1, "", ColunaImpostoTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The file path and executable are saved as text without existence checks.
            If Alterou("TOLEDO", "ARQUIVO DE PRODUTOS", 1, "", ToledoArquivoSaidaTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "TOLEDO", "ARQUIVO DE PRODUTOS", 1, "", ToledoArquivoSaidaTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("TOLEDO", "EXECUTAVEL", 1, "", ToledoExecutavelTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "TOLEDO", "EXECUTAVEL", 1, "", ToledoExecutavelTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' The layout is taken from the combo's Text, so a typed value is accepted.
            If Alterou("TOLEDO", "LAYOUT", 1, "", ToledoLayoutComboBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "TOLEDO", "LAYOUT", 1, "", ToledoLayoutComboBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("VALOR", "ALTERACAO DE VALOR", 1, "", AlteraValorTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "VALOR", "ALTERACAO DE VALOR", 1, "", AlteraValorTextBox.Text.Trim, ProPublicas.sUser))
            End If
            If Alterou("VENDEDOR", "Vendedor x Bloqueio de Linha", 1, "", BloqueioTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "VENDEDOR", "Vendedor x Bloqueio de Linha", 1, "", BloqueioTextBox.Text.Trim, ProPublicas.sUser))
            End If
            ' Last setting. Any new block should go before the string is taken below, or its line
            ' will be missing from the result.
            If Alterou("Ticket", "Endereco Dependente", 1, "", enderecodependenteTextBox.Text.Trim) Then
                sSql.AppendLine(LandeZaOn.GravaConfig(ProPublicas.sCodLoja, "Ticket", "Endereco Dependente", 1, "", enderecodependenteTextBox.Text.Trim, ProPublicas.sUser))
            End If

            ' The text holds one line per changed setting, plus the invoice-number update when
            ' accepted. It is empty when nothing changed and no update was accepted.
            sSqlTemp = sSql.ToString

            ' The caller decides whether and when to execute the returned lines.
            Return sSqlTemp

        Catch ex As Exception
            ' Any failure, including conversions in the invoice check, surfaces as a plain
            ' Exception. Its message is "Erro GravaEmpresa", a new line, then the inner message.
            ' Lines built before the failure are not returned, but an occurrence already logged
            ' stays logged.
            Throw New Exception("Erro GravaEmpresa" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region

End Class
