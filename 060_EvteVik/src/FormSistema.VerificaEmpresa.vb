' Loads stored configuration values into the controls of the system settings form, then replaces
' the convenio invoice number with one read from the database. VerificaEmpresa takes a DataTable
' of configuration rows and asks RetornaRow for each section/key pair. For each pair it copies the
' DSC_VALOR column of the first returned row into a TextBox, ComboBox or radio button pair, and
' blanks the control when nothing comes back. A few values are translated on the way: the fidelity
' type, the CALRELIA mode and two S/N flags. The last step reads the model and series boxes filled
' earlier in the same method, so it must stay after those lookups, and it also sets the form field
' _sNota. Any exception stops the load and is rethrown with the method name put before its
' message.
Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the settings controls from dtConfig, one lookup per setting, in the order written.
    ''' Each control gets either the stored text or an empty string, except the two S/N radio pairs,
    ''' which are left as they were when their key is missing. The caller must pass a table whose
    ''' rows have a DSC_VALOR column, because every found row is read through that column name.
    ''' </summary>
    Private Sub VerificaEmpresa(dtConfig As DataTable)
        ' Holds the rows RetornaRow returns for the current section/key pair and is reused by
        ' every lookup. A lookup that matches more than one row still uses only element 0.
        Dim drEmp() As DataRow
        ' Filled by GenericReadSql in the last step and read only there; it stays empty when model
        ' or series is blank.
        Dim dtNota As New DataTable
        ' Used only by the fidelity type lookup, where the raw value may be replaced by a display
        ' name before it reaches the combo box.
        Dim sNota As New String(String.Empty)

        ' All lookups share this single Try. If any step throws, the controls already filled keep
        ' their new values, and every control after that point keeps whatever it showed before the
        ' call.
        Try
            ' Each block below follows the same pattern: look up a section and key, check that at
            ' least one row came back, then copy row 0's DSC_VALOR as text or clear the control.
            drEmp = RetornaRow(dtConfig, "ATENDIMENTO", "F6 ALTERAR COM BROWSE")
            If drEmp.Length > 0 Then
                ' DBNull.ToString gives an empty string, so a row whose DSC_VALOR is null looks
                ' the same as a missing row. The value goes in exactly as stored, spaces included.
                f6AlteraTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ' Clearing matters when the form is loaded again: without this line, a key removed
                ' from the table would keep showing its previous value.
                f6AlteraTextBox.Text = String.Empty
            End If

            ' The key is passed in mixed case, unlike the upper-case keys around it, and goes to
            ' RetornaRow exactly as written.
            drEmp = RetornaRow(dtConfig, "ATENDIMENTO", "Multiplo")
            If drEmp.Length > 0 Then
                MultAtendTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                MultAtendTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ATENDIMENTO", "PRIMEIRA TECLA ORCAMENTO")
            If drEmp.Length > 0 Then
                ' This is the one lookup in the method that trims its value. A stored " F2 " shows
                ' as "F2" here, while every other box keeps its surrounding spaces.
                TextBoxPrimTeclaOrc.Text = drEmp(0)("DSC_VALOR").ToString.Trim
            Else
                TextBoxPrimTeclaOrc.Text = String.Empty
            End If

            ' The section name here holds a space; keys and sections are always passed as literal
            ' strings, so a change in spelling changes which row is found.
            drEmp = RetornaRow(dtConfig, "Arquivo Texto", "Principal")
            If drEmp.Length > 0 Then
                PrincipalTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                PrincipalTextBox.Text = String.Empty
            End If

            ' The four Boleto-section values below go into separate boxes. Nothing in this method
            ' checks that paths or executables exist; they are copied as text only.
            drEmp = RetornaRow(dtConfig, "Boleto", "Diretorio")
            If drEmp.Length > 0 Then
                BoletoDiretorioTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                BoletoDiretorioTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Boleto", "Executavel")
            If drEmp.Length > 0 Then
                BoletoExecutavelTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                BoletoExecutavelTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Boleto", "CAIXA SEQUENCIA")
            If drEmp.Length > 0 Then
                CaixaSequenciaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CaixaSequenciaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Boleto", "ESCRITORIO SEQUENCIA")
            If drEmp.Length > 0 Then
                EscritorioSequenciaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                EscritorioSequenciaTextBox.Text = String.Empty
            End If

            ' A single-key section; its value is shown raw, with no translation of flags or
            ' numbers.
            drEmp = RetornaRow(dtConfig, "CADASTRO PRODUTO", "FORCA LINHA")
            If drEmp.Length > 0 Then
                ForcaLinhaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ForcaLinhaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "CLOSEUP", "CODIGO REDE")
            If drEmp.Length > 0 Then
                codigoredeTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                codigoredeTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "CLOSEUP", "CODIGO FILIAL")
            If drEmp.Length > 0 Then
                codigofilialTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                codigofilialTextBox.Text = String.Empty
            End If

            ' On these combo boxes the stored value is written to Text directly rather than chosen
            ' from the list by index.
            drEmp = RetornaRow(dtConfig, "COLETOR", "LayOut Entrada")
            If drEmp.Length > 0 Then
                ColetorEntradaComboBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ColetorEntradaComboBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COLETOR", "LayOut Saida")
            If drEmp.Length > 0 Then
                ColetorSaidaComboBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ColetorSaidaComboBox.Text = String.Empty
            End If

            ' Seven keys are read under "COMISSAO" in upper case. The next-but-seven lookup passes
            ' "Comissao" instead, a different string that is handed to RetornaRow unchanged.
            drEmp = RetornaRow(dtConfig, "COMISSAO", "COMISSAO SOBRE PROMOCAO")
            If drEmp.Length > 0 Then
                ComissaoSobrePromocaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComissaoSobrePromocaoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "DATA DA VENDA EM CARTAO")
            If drEmp.Length > 0 Then
                DataVendaCartaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DataVendaCartaoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "DIFERENCIADA PELO DESCONTO")
            If drEmp.Length > 0 Then
                DiferenciadaPeloDescontoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiferenciadaPeloDescontoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "ENDERECO DE PRODUTO")
            If drEmp.Length > 0 Then
                EnderecoProdutoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                EnderecoProdutoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "FORMAS DE PAGAMENTO")
            If drEmp.Length > 0 Then
                FormadePagamentoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                FormadePagamentoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "PRODUTO x QUANTIDADE")
            If drEmp.Length > 0 Then
                ProdutoQuantidadeTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ProdutoQuantidadeTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "TAXA DA VENDA EM CARTAO")
            If drEmp.Length > 0 Then
                TaxadeVendaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TaxadeVendaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "COMISSAO", "RESPONSAVEL POR TOTAL")
            If drEmp.Length > 0 Then
                ResponsavelPorTotalTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ResponsavelPorTotalTextBox.Text = String.Empty
            End If

            ' Section passed as "Comissao", not "COMISSAO" as in the lookups above.
            drEmp = RetornaRow(dtConfig, "Comissao", "Margem de Produto")
            If drEmp.Length > 0 Then
                ComissaoMargemTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComissaoMargemTextBox.Text = String.Empty
            End If

            ' This value is only a placeholder for the invoice box. The last step of the method
            ' overwrites it or clears it, so after the call it never shows the stored config value
            ' except when the database read returns False.
            drEmp = RetornaRow(dtConfig, "Convenio", "Nota Fiscal")
            If drEmp.Length > 0 Then
                ConvenioNotaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ConvenioNotaTextBox.Text = String.Empty
            End If

            ' The series value is later passed to Convert.ToInt32 when the model is also filled. A
            ' series such as "1" works, but "A" throws and ends the whole method through the
            ' Catch.
            drEmp = RetornaRow(dtConfig, "Convenio", "SERIE")
            If drEmp.Length > 0 Then
                SerieTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                SerieTextBox.Text = String.Empty
            End If

            ' The model value, trimmed, decides whether the database query at the end runs at all:
            ' a blank or whitespace-only model skips it.
            drEmp = RetornaRow(dtConfig, "Convenio", "MODELO")
            If drEmp.Length > 0 Then
                ModeloTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ModeloTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Convenio", "DESPESAS")
            If drEmp.Length > 0 Then
                DespesasTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DespesasTextBox.Text = String.Empty
            End If

            ' These three keys sit under "Compras"; the seven after them are under "Compra". Both
            ' strings are passed as written, so they are separate sections for RetornaRow.
            drEmp = RetornaRow(dtConfig, "Compras", "Estoque no TXT")
            If drEmp.Length > 0 Then
                ComprasEstoqueTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComprasEstoqueTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compras", "Preco no TXT")
            If drEmp.Length > 0 Then
                ComprasPrecoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComprasPrecoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compras", "Extensao do TXT")
            If drEmp.Length > 0 Then
                ComprasExtensaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComprasExtensaoTextBox.Text = String.Empty
            End If

            ' Section string "Compra" from here to the "Cadastro Recepcao" key.
            drEmp = RetornaRow(dtConfig, "Compra", "Soma Ipi Custo")
            If drEmp.Length > 0 Then
                ComprasSomaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComprasSomaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Debita Icms Custo")
            If drEmp.Length > 0 Then
                ComprasDebitoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ComprasDebitoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Orcamento")
            If drEmp.Length > 0 Then
                CpaOrcTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CpaOrcTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Historico")
            If drEmp.Length > 0 Then
                CpaHisTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CpaHisTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Verifica Historico")
            If drEmp.Length > 0 Then
                VerificaHistoricoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                VerificaHistoricoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Relatorio Arquivo Texto")
            If drEmp.Length > 0 Then
                RelArqTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                RelArqTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Forca Sugestao")
            If drEmp.Length > 0 Then
                ForcaSugTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ForcaSugTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Compra", "Cadastro Recepcao")
            If drEmp.Length > 0 Then
                CadastroRecepcaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CadastroRecepcaoTextBox.Text = String.Empty
            End If

            ' A single-key section whose name holds spaces and a hyphen, passed verbatim.
            drEmp = RetornaRow(dtConfig, "CURVAS - CLIENTES", "Valores")
            If drEmp.Length > 0 Then
                CurvasValoresTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CurvasValoresTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Custo", "Custo Ponderado")
            If drEmp.Length > 0 Then
                CustoCfopTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CustoCfopTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Custo", "CFOP Bonificado")
            If drEmp.Length > 0 Then
                CustoPonderadoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CustoPonderadoTextBox.Text = String.Empty
            End If

            ' The three DESCONTO values are shown raw. Any numeric meaning is left to whatever
            ' code later reads these boxes.
            drEmp = RetornaRow(dtConfig, "DESCONTO", "Limitador de Desconto Sobre Custo")
            If drEmp.Length > 0 Then
                DescSobreCustoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DescSobreCustoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "DESCONTO", "Margem Sobre Custo")
            If drEmp.Length > 0 Then
                DescMargemTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DescMargemTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "DESCONTO", "Exeto para Linhas")
            If drEmp.Length > 0 Then
                DescLinhaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DescLinhaTextBox.Text = String.Empty
            End If

            ' Two Duracao keys feed two separate boxes; neither is parsed here.
            drEmp = RetornaRow(dtConfig, "Duracao", "Dias Para Vencer")
            If drEmp.Length > 0 Then
                DuracaoVencerTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DuracaoVencerTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Duracao", "Dias Vencidos")
            If drEmp.Length > 0 Then
                DuracaoVencidosTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DuracaoVencidosTextBox.Text = String.Empty
            End If

            ' The key is the literal text "001"; the matching APOS section below uses the same
            ' key.
            drEmp = RetornaRow(dtConfig, "EXECUTAR ANTES DO FECHAMENTO", "001")
            If drEmp.Length > 0 Then
                FechamentoAntesTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                FechamentoAntesTextBox.Text = String.Empty
            End If

            ' Unlike most lookups, this one passes a fourth argument, 2, to RetornaRow. The two
            ' Etiqueta keys both do this.
            drEmp = RetornaRow(dtConfig, "Etiqueta", "Saida da Impressora", 2)
            If drEmp.Length > 0 Then
                EtiquetaSaidaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                EtiquetaSaidaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Etiqueta", "Debug", 2)
            If drEmp.Length > 0 Then
                TraceEtqTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TraceEtqTextBox.Text = String.Empty
            End If

            ' Read after the Etiqueta pair although it belongs with the ANTES lookup; the order
            ' has no effect because each block writes its own box.
            drEmp = RetornaRow(dtConfig, "EXECUTAR APOS FECHAMENTO", "001")
            If drEmp.Length > 0 Then
                FechamentoDepoisTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                FechamentoDepoisTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "EXPEDICAO", "QUANTIDADE")
            If drEmp.Length > 0 Then
                ExpQtdTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ExpQtdTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "EXPEDICAO", "DESCRICAO TECNICA")
            If drEmp.Length > 0 Then
                ExpDescricaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ExpDescricaoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "EXPEDICAO", "ESPECIAL")
            If drEmp.Length > 0 Then
                EspecialTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                EspecialTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "EXPEDICAO", "RELATORIOOBS")
            If drEmp.Length > 0 Then
                RelObsTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                RelObsTextBox.Text = String.Empty
            End If

            ' The four FEBRAFAR keys fill four boxes with text only; the directory is not checked.
            drEmp = RetornaRow(dtConfig, "FEBRAFAR", "NOME DA REDE")
            If drEmp.Length > 0 Then
                TextBoxFFNomeRede.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxFFNomeRede.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FEBRAFAR", "LAYOUT")
            If drEmp.Length > 0 Then
                TextBoxFFLayout.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxFFLayout.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FEBRAFAR", "NOME DO ARQUIVO")
            If drEmp.Length > 0 Then
                TextBoxFFNomeArquivo.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxFFNomeArquivo.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FEBRAFAR", "DIRETORIO DESTINO DO ARQUIVO GERADO")
            If drEmp.Length > 0 Then
                TextBoxFFDiretorioDestino.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxFFDiretorioDestino.Text = String.Empty
            End If

            ' Two FECHAMENTO keys, each copied as stored.
            drEmp = RetornaRow(dtConfig, "FECHAMENTO", "EMAIL")
            If drEmp.Length > 0 Then
                EmailTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                EmailTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FECHAMENTO", "AUTOMATICO")
            If drEmp.Length > 0 Then
                TextBoxFechamentoAutomatico.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxFechamentoAutomatico.Text = String.Empty
            End If

            ' Only this fidelity key is translated: the raw value is kept in sNota so the Select
            ' Case below can swap it for a display name.
            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "TIPO")
            If drEmp.Length > 0 Then
                sNota = drEmp(0)("DSC_VALOR").ToString
                ' sNota is a String, so the Integer cases are turned into text and compared as
                ' text: only "2" and "3" match. Any other value, blank or not a number, is kept.
                Select Case sNota
                    Case 2
                        sNota = "BRPOUPA"
                    Case 3
                        sNota = "SOLLENIX"
                End Select

                ' The combo box receives the translated name when the case matched, otherwise the
                ' raw stored text, which may be empty.
                FidelidadeComboBox.Text = sNota

            Else
                ' No fidelity type row: the combo box is blanked rather than left on a previous
                ' choice.
                FidelidadeComboBox.Text = String.Empty
            End If

            ' The remaining FIDELIDADE keys are copied unchanged into their boxes.
            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "PASTA")
            If drEmp.Length > 0 Then
                PathFidelTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                PathFidelTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "BANDEIRA")
            If drEmp.Length > 0 Then
                BandeiraTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                BandeiraTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "CUPOM")
            If drEmp.Length > 0 Then
                CupomFidelTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CupomFidelTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "CODIGO")
            If drEmp.Length > 0 Then
                CodFidelTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CodFidelTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "FIDELIDADE", "URL")
            If drEmp.Length > 0 Then
                UrlFidelidadeTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                UrlFidelidadeTextBox.Text = String.Empty
            End If

            ' Single-key section; the value is shown as stored.
            drEmp = RetornaRow(dtConfig, "Filtro", "Setor")
            If drEmp.Length > 0 Then
                FiltroSetorTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                FiltroSetorTextBox.Text = String.Empty
            End If

            ' Keys from here to "QT CUPOM PRZ" are read under the upper-case section "GERAL".
            drEmp = RetornaRow(dtConfig, "GERAL", "Descricao Tecnica")
            If drEmp.Length > 0 Then
                TecnicaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TecnicaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "GERAL", "DURACAO")
            If drEmp.Length > 0 Then
                DuracaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DuracaoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "GERAL", "DURACAO TELA LOGIN")
            If drEmp.Length > 0 Then
                TEditDuracaoTelaLogin.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TEditDuracaoTelaLogin.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "GERAL", "IDENTIFICA CPF")
            If drEmp.Length > 0 Then
                IdentificaCFPTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                IdentificaCFPTextBox.Text = String.Empty
            End If

            ' First read of "Identifica Saldo", under "GERAL". The same box is written again a few
            ' blocks below, under "Geral".
            drEmp = RetornaRow(dtConfig, "GERAL", "Identifica Saldo")
            If drEmp.Length > 0 Then
                IdentificaSaldoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                IdentificaSaldoTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "GERAL", "POSOLOGIA COM DURACAO")
            If drEmp.Length > 0 Then
                PosologiaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                PosologiaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "GERAL", "QT CUPOM PRZ")
            If drEmp.Length > 0 Then
                QtCupomTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                QtCupomTextBox.Text = String.Empty
            End If

            ' This lookup writes the same box as the "GERAL" one above, so its result wins. If it
            ' finds a row, that value replaces the earlier one. If it finds none, the box ends
            ' empty even when the "GERAL" lookup had a value.
            drEmp = RetornaRow(dtConfig, "Geral", "Identifica Saldo")
            If drEmp.Length > 0 Then
                IdentificaSaldoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                IdentificaSaldoTextBox.Text = String.Empty
            End If

            ' From here to "BuscaCep" the section is passed as "Geral".
            drEmp = RetornaRow(dtConfig, "Geral", "Informa Lote")
            If drEmp.Length > 0 Then
                GeralLoteTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                GeralLoteTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Geral", "BuscaCep")
            If drEmp.Length > 0 Then
                BuscaCepTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                BuscaCepTextBox.Text = String.Empty
            End If

            ' The CALRELIA mode drives a radio pair instead of a text box, and every path picks
            ' exactly one of the two buttons.
            drEmp = RetornaRow(dtConfig, "CALRELIA", "COMUNICACAO")
            If drEmp.Length > 0 Then
                ' CInt needs numeric text. A stored value such as "abc" or an empty DSC_VALOR
                ' throws here, the Catch ends the method, and none of the later controls are
                ' filled.
                If CInt(drEmp(0)("DSC_VALOR").ToString) = ModoCalrelia.XML Then
                    CalreliaXmlRadioButton.Checked = True
                Else
                    ' Any integer other than ModoCalrelia.XML selects JSON; there is no third
                    ' choice.
                    CalreliaJsonRadioButton.Checked = True
                End If
            Else
                ' No CALRELIA mode row defaults to XML, the same button a matching value selects.
                CalreliaXmlRadioButton.Checked = True
            End If

            drEmp = RetornaRow(dtConfig, "CALRELIA", "URL")
            If drEmp.Length > 0 Then
                CalreliaURLTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CalreliaURLTextBox.Text = String.Empty
            End If

            ' The ImsHealth keys below each fill their own box with the raw stored text,
            ' directories and FTP settings alike.
            drEmp = RetornaRow(dtConfig, "ImsHealth", "Codigo ImsHealth")
            If drEmp.Length > 0 Then
                codigoimsTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                codigoimsTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Codigo Cliente")
            If drEmp.Length > 0 Then
                codigoclienteTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                codigoclienteTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Delivery")
            If drEmp.Length > 0 Then
                DeliveryTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DeliveryTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Produto")
            If drEmp.Length > 0 Then
                DiretorioProdTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioProdTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Venda")
            If drEmp.Length > 0 Then
                DiretorioVdaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioVdaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Cliente")
            If drEmp.Length > 0 Then
                DiretorioCliTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioCliTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Compra")
            If drEmp.Length > 0 Then
                DiretorioCpaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioCpaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Estoque")
            If drEmp.Length > 0 Then
                DiretorioEstTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioEstTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Pedido")
            If drEmp.Length > 0 Then
                DiretorioPedTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioPedTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "Diretorio Arquivo Entrada")
            If drEmp.Length > 0 Then
                DiretorioEntTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DiretorioEntTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "FTP")
            If drEmp.Length > 0 Then
                ftpimshealtTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ftpimshealtTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "USUARIO")
            If drEmp.Length > 0 Then
                UsuarioimshealtTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                UsuarioimshealtTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ImsHealth", "SENHA")
            If drEmp.Length > 0 Then
                SenhaimshealtTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                SenhaimshealtTextBox.Text = String.Empty
            End If

            ' Stored value written to the combo box Text, like the COLETOR layouts.
            drEmp = RetornaRow(dtConfig, "INVENTARIO", "Arquivo Externo")
            If drEmp.Length > 0 Then
                ArqExternoInvComboBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ArqExternoInvComboBox.Text = String.Empty
            End If

            ' An IDENTIFICACAO lookup sits between two INVENTARIO ones; each block is independent,
            ' so order does not matter here.
            drEmp = RetornaRow(dtConfig, "IDENTIFICACAO", "FORCA CADASTRO")
            If drEmp.Length > 0 Then
                ForcaCadastroTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ForcaCadastroTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "INVENTARIO", "CODIGO ALTERNATIVO")
            If drEmp.Length > 0 Then
                InvCodAltTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                InvCodAltTextBox.Text = String.Empty
            End If

            ' The four LINKEDFARMA keys are copied as stored, with no trimming.
            drEmp = RetornaRow(dtConfig, "LINKEDFARMA", "PATH")
            If drEmp.Length > 0 Then
                PathLinkedTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                PathLinkedTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "LINKEDFARMA", "FTP")
            If drEmp.Length > 0 Then
                FTPLinkedTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                FTPLinkedTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "LINKEDFARMA", "USUARIO")
            If drEmp.Length > 0 Then
                UsuarioLinkedTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                UsuarioLinkedTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "LINKEDFARMA", "SENHA")
            If drEmp.Length > 0 Then
                SenhaLinkedTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                SenhaLinkedTextBox.Text = String.Empty
            End If

            ' "Coluna Imposto" is read here under "Lucratividade" and again later under
            ' "Rentabilidade", into different boxes.
            drEmp = RetornaRow(dtConfig, "Lucratividade", "Coluna Imposto")
            If drEmp.Length > 0 Then
                ColunaImpostoLucroTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ColunaImpostoLucroTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Milhas", "IDENTIFICA")
            If drEmp.Length > 0 Then
                IdentificaMilhasTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                IdentificaMilhasTextBox.Text = String.Empty
            End If

            ' NOTA FISCAL keys; the CFOP selection one below drives a radio pair.
            drEmp = RetornaRow(dtConfig, "NOTA FISCAL", "Dados Especiais")
            If drEmp.Length > 0 Then
                DadosEspecialTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DadosEspecialTextBox.Text = String.Empty
            End If

            ' This block has no Else. When the key is missing, both CFOP buttons keep whatever
            ' state they had before the call.
            drEmp = RetornaRow(dtConfig, "NOTA FISCAL", "SELECIONA CFOP")
            If drEmp.Length > 0 Then
                ' Only the exact text "S" selects Sim. Any other stored text, including blank or
                ' "N", selects Nao. Both buttons are set explicitly so exactly one is checked.
                If drEmp(0)("DSC_VALOR").ToString = "S" Then
                    SimSelCFOPRadioButton.Checked() = True
                    NaoSelCFOPRadioButton.Checked() = False
                Else
                    SimSelCFOPRadioButton.Checked() = False
                    NaoSelCFOPRadioButton.Checked() = True
                End If

            End If

            drEmp = RetornaRow(dtConfig, "NOTA FISCAL", "Dados do Dependente")
            If drEmp.Length > 0 Then
                DepNotaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                DepNotaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "NOTA FISCAL", "Pedido Dadosadicionais")
            If drEmp.Length > 0 Then
                PedAdicTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                PedAdicTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "NOTA FISCAL", "Observacao Dadosadicionais")
            If drEmp.Length > 0 Then
                ObsAdicTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ObsAdicTextBox.Text = String.Empty
            End If

            ' Two ORCAMENTO values, shown raw; the count of copies is not parsed here.
            drEmp = RetornaRow(dtConfig, "ORCAMENTO", "QUANTIDADE DE VIAS")
            If drEmp.Length > 0 Then
                QuantidadesViasTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                QuantidadesViasTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "ORCAMENTO", "RELATORIO ORCAMENTOS")
            If drEmp.Length > 0 Then
                RelOrcTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                RelOrcTextBox.Text = String.Empty
            End If

            ' Same rule as the CFOP flag: no row leaves the PBM buttons untouched, "S" checks Sim,
            ' and anything else checks Nao.
            drEmp = RetornaRow(dtConfig, "PBM", "MARCA PRODUTOS")
            If drEmp.Length > 0 Then
                If drEmp(0)("DSC_VALOR").ToString = "S" Then
                    SimPbmRadioButton.Checked() = True
                    NaoPbmRadioButton.Checked() = False
                Else
                    SimPbmRadioButton.Checked() = False
                    NaoPbmRadioButton.Checked() = True
                End If

            End If

            ' Single PROMOCAO key, copied as stored.
            drEmp = RetornaRow(dtConfig, "PROMOCAO", "QUANTIDADE")
            If drEmp.Length > 0 Then
                QuantidadeTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                QuantidadeTextBox.Text = String.Empty
            End If

            ' Two PSICO keys, each into its own box.
            drEmp = RetornaRow(dtConfig, "PSICO", "CONTROLE")
            If drEmp.Length > 0 Then
                ControleTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ControleTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "PSICO", "VALIDA RECEITA")
            If drEmp.Length > 0 Then
                ValidaReceitaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ValidaReceitaTextBox.Text = String.Empty
            End If

            ' This RECEPCAO lookup passes 2 as the fourth argument to RetornaRow, while the eight
            ' after it pass 1.
            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Identificacao Com Codigo", 2)
            If drEmp.Length > 0 Then
                RecepcaoIdentificaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                RecepcaoIdentificaTextBox.Text = String.Empty
            End If

            ' Value and cost updates are read as eight separate keys, four for value and four for
            ' cost, all with fourth argument 1.
            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Valor Com Substituicao", 1)
            If drEmp.Length > 0 Then
                AtuValSubsTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuValSubsTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Valor Com IPI", 1)
            If drEmp.Length > 0 Then
                AtuValIpiTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuValIpiTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Valor Com Desconto", 1)
            If drEmp.Length > 0 Then
                AtuValDescTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuValDescTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Valor Com FCP", 1)
            If drEmp.Length > 0 Then
                ValorFCPTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ValorFCPTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Custo Com Substituicao", 1)
            If drEmp.Length > 0 Then
                AtuPmuSubsTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuPmuSubsTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Custo Com IPI", 1)
            If drEmp.Length > 0 Then
                AtuPmuIpiTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuPmuIpiTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Custo Com Desconto", 1)
            If drEmp.Length > 0 Then
                AtuPmuDescTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AtuPmuDescTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "RECEPCAO", "Atualiza Custo Com FCP", 1)
            If drEmp.Length > 0 Then
                CustoFCPTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                CustoFCPTextBox.Text = String.Empty
            End If

            ' A long key under CHECK-OUT; the message text is shown exactly as stored.
            drEmp = RetornaRow(dtConfig, "CHECK-OUT", "MENSAGEM PRODUTO PERTENCE AO ORCAMENTO")
            If drEmp.Length > 0 Then
                TextBoxEmpresa5_msgprodpertorc.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                TextBoxEmpresa5_msgprodpertorc.Text = String.Empty
            End If

            ' Two Relatorio keys, copied unchanged.
            drEmp = RetornaRow(dtConfig, "Relatorio", "ColPra102")
            If drEmp.Length > 0 Then
                ColPra102TextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ColPra102TextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Relatorio", "Avaliacao")
            If drEmp.Length > 0 Then
                AvaliacaoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AvaliacaoTextBox.Text = String.Empty
            End If

            ' Same key as the Lucratividade lookup above but under "Rentabilidade", so the two
            ' boxes can hold different values.
            drEmp = RetornaRow(dtConfig, "Rentabilidade", "Coluna Imposto")
            If drEmp.Length > 0 Then
                ColunaImpostoTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ColunaImpostoTextBox.Text = String.Empty
            End If

            ' The three TOLEDO values; the layout goes to a combo box Text like the other layouts.
            drEmp = RetornaRow(dtConfig, "TOLEDO", "ARQUIVO DE PRODUTOS")
            If drEmp.Length > 0 Then
                ToledoArquivoSaidaTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ToledoArquivoSaidaTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "TOLEDO", "EXECUTAVEL")
            If drEmp.Length > 0 Then
                ToledoExecutavelTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ToledoExecutavelTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "TOLEDO", "LAYOUT")
            If drEmp.Length > 0 Then
                ToledoLayoutComboBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                ToledoLayoutComboBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "Ticket", "Endereco Dependente")
            If drEmp.Length > 0 Then
                enderecodependenteTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                enderecodependenteTextBox.Text = String.Empty
            End If

            ' The last plain lookups; after VENDEDOR the method moves on to the database step.
            drEmp = RetornaRow(dtConfig, "VALOR", "ALTERACAO DE VALOR")
            If drEmp.Length > 0 Then
                AlteraValorTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                AlteraValorTextBox.Text = String.Empty
            End If

            drEmp = RetornaRow(dtConfig, "VENDEDOR", "VENDEDOR X BLOQUEIO DE LINHA")
            If drEmp.Length > 0 Then
                BloqueioTextBox.Text = drEmp(0)("DSC_VALOR").ToString
            Else
                BloqueioTextBox.Text = String.Empty
            End If

            ' Final step: when model and series are both non-blank after trimming, the invoice
            ' number is queried and replaces the config value read earlier. If either is blank,
            ' the box and _sNota are cleared. Whitespace-only counts as blank.
            If ModeloTextBox.Text.Trim <> String.Empty Then
                ' Model is known here; a blank series skips the query and clears the invoice box
                ' and _sNota.
                If SerieTextBox.Text.Trim <> String.Empty Then
                    ' The query text comes from LandeZaOn.Nota with the store code, the trimmed
                    ' model and the series as an integer. With series " 1 ", Trim gives "1" and
                    ' Convert.ToInt32 gives 1. Non-numeric or overflowing series text throws
                    ' FormatException or OverflowException, which the Catch rethrows.
                    _oComando.CommandText = LandeZaOn.Nota(Almevik.ProPublicas.sCodLoja, ModeloTextBox.Text.Trim, Convert.ToInt32(SerieTextBox.Text.Trim))

                    ' When GenericReadSql returns False, neither the box nor _sNota is touched, so
                    ' the box keeps the "Nota Fiscal" config value set earlier.
                    If _oAdo.GenericReadSql(dtNota, _oComando) Then
                        ' Only the first row's NRO_NFE is used, even if the query returns several.
                        If dtNota.Rows.Count > 0 Then
                            ' The box and the form field _sNota get the same NRO_NFE text; a null
                            ' NRO_NFE gives an empty string in both.
                            ConvenioNotaTextBox.Text = dtNota.Rows(0)("NRO_NFE").ToString
                            _sNota = dtNota.Rows(0)("NRO_NFE").ToString
                        Else
                            ' The query ran but returned no rows: the box is cleared, but _sNota
                            ' keeps whatever it held before this call.
                            ConvenioNotaTextBox.Text = ""
                        End If
                    End If
                Else
                    ' Series blank: clears both the field and the box, so neither keeps a number
                    ' from an earlier load.
                    _sNota = String.Empty
                    ConvenioNotaTextBox.Text = ""
                End If
            Else
                ' Model blank: same clearing as a blank series, done without any query.
                _sNota = String.Empty
                ConvenioNotaTextBox.Text = ""
            End If

        Catch ex As Exception
            ' The new exception carries the method name and the original message only. The caller
            ' sees, for example, "Erro VerificaEmpresa - " followed by a new line and the
            ' FormatException text for a bad series.
            Throw New Exception("Erro VerificaEmpresa - " & vbNewLine & ex.Message)
        End Try
    End Sub
End Class
