' A lookup dialog over auxiliary tables: the caller sets _iTipo to a Tb_Auxiliares value before
' showing it, and on load the label text and any extra filters are prepared for that type.
' Pressing Enter in PesquisaTextBox builds the SQL text for that type from the trimmed input,
' adding the store code as a parameter for some types. The results are read into _dtPesquisa and
' shown in a FormBrowser for the user to pick from. A picked row is stored in _drPesquisa and the
' form closes; otherwise the box is cleared for another try. _oComando is reused across every
' search the same form instance makes.
Imports Conexao.ADOSeven
Imports Auxiliares

Public Class PesquisaForm
    ''' <summary>
    ''' Shared command for every search; it gets its connection in PesquisaForm_Load and its text
    ''' and parameters on each Enter.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Runs _oComando and fills _dtPesquisa.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Row chosen in FormBrowser; it stays Nothing when the form closes without a pick, so the
    ''' caller can test it for a selection.
    ''' </summary>
    Public _drPesquisa As DataRow
    ''' <summary>
    ''' Replaced by a new table on each search, so it holds only the rows of the last query.
    ''' </summary>
    Public _dtPesquisa As New DataTable
    ''' <summary>
    ''' Tb_Auxiliares value that decides the query and label; the default of -1 matches none of the
    ''' Select cases below.
    ''' </summary>
    Public _iTipo As Integer = -1

    ''' <summary>
    ''' Closes the form without changing _drPesquisa.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PesquisaForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Converts the integer type to the enum only to get the label's description; the Select
        ' below still tests the raw integer.
        Dim iTipo As Tb_Auxiliares = CType(_iTipo, Tb_Auxiliares)

        Try
            ' The connection must be set here, before any KeyDown search runs _oComando.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            lblPesquisa.Text = ObterDescricao(iTipo)

            ' Only product details gets extra setup: the status panel with the active and inactive
            ' radio buttons is shown, and the empty search box takes focus.
            Select Case _iTipo
                Case Tb_Auxiliares.Detalhes_de_Produtos
                    PesquisaTextBox.Select()
                    PesquisaTextBox.Text = String.Empty
                    Panel2.Visible = True
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaForm_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub sair()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter runs the search for the current _iTipo and F9 closes the form; any other key only
    ''' resets _drPesquisa.
    ''' </summary>
    Sub ProcuraTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PesquisaTextBox.KeyDown
        Dim oForm As New FormBrowser

        Try
            ' Reset on every key so that closing with F9 leaves no pick from a previous try.
            _drPesquisa = Nothing
            oForm = New FormBrowser

            ' Every branch below builds its query text from the trimmed box text, so "  abc " is
            ' searched as "abc".
            Select Case e.KeyCode
                Case Keys.Enter

                    Select Case _iTipo
                        Case Tb_Auxiliares.Atributo_1
                            _oComando.CommandText = Comando.Atributo1(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Atributo_2
                            _oComando.CommandText = Comando.Atributo2(PesquisaTextBox.Text.Trim)

                        ' Branches that add @CODLOJA clear the parameter collection first, so
                        ' repeated searches do not add the parameter again; branches without
                        ' parameters leave the collection as it is.
                        Case Tb_Auxiliares.Balancas
                            _oComando.CommandText = Comando.Balanca(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Classificacao_Fiscal
                            ' Uses a different text builder, which takes the store code as an
                            ' argument instead of the @CODLOJA parameter.
                            _oComando.CommandText = Almevik.StringConexao.Classificacao("", PesquisaTextBox.Text.Trim, "", Almevik.ProPublicas.sCodLoja)

                        Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                            _oComando.CommandText = Comando.CFOP(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Endereços_de_Produtos
                            _oComando.CommandText = Comando.EnderecoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Grupo_de_Clientes
                            _oComando.CommandText = Comando.GrupoCliente(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Grupo_de_Produtos
                            _oComando.CommandText = Comando.GrupoProduto(PesquisaTextBox.Text.Trim)

                        ' ICMS entrada and saída share one query text and differ only in
                        ' @FLAGINTERESTADUAL, "E" here and "S" in the next branch.
                        Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA
                            _oComando.CommandText = Comando.ICMSEntradaSaida(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@FLAGINTERESTADUAL", "E")
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ICMS_Interestadual_SAIDA
                            _oComando.CommandText = Comando.ICMSEntradaSaida(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@FLAGINTERESTADUAL", "S")
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ICMS_Relacionado
                            _oComando.CommandText = Comando.IcmsRelacionado(PesquisaTextBox.Text.Trim, String.Empty)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Linhas_de_Produto
                            _oComando.CommandText = Comando.LinhaProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Ocorrencias_de_Estoque
                            _oComando.CommandText = Comando.OcorrenciaEstoque(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Setor_de_Clientes
                            _oComando.CommandText = Comando.SetorClientes(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Situacao_Tributaria
                            _oComando.CommandText = Comando.SituacaoTributaria(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tipo_de_Documento
                            _oComando.CommandText = Comando.TipoDocumento(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tipos_de_Produtos
                            _oComando.CommandText = Comando.TipoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tipos_de_Clientes
                            _oComando.CommandText = Comando.TipoCliente(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tipos_de_Fornecedor
                            _oComando.CommandText = Comando.TipoFornecedor(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tributos
                            _oComando.CommandText = Comando.Tributos(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Unidade_de_Produto
                            _oComando.CommandText = Comando.UnidadeProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Unidades_da_Federacao
                            _oComando.CommandText = Comando.UnidadesFederecao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Acompanhamento
                            _oComando.CommandText = Comando.AcompProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Apresentacao_do_Produto
                            _oComando.CommandText = Comando.ApresentacaoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Arquivo_Magnetico
                            _oComando.CommandText = Comando.ArquivoMagneticoLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Consulta_de_Cheque
                            _oComando.CommandText = Comando.ConsultaChequeLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.eCommerce
                            _oComando.CommandText = Comando.eCommerceLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Gavetas
                            _oComando.CommandText = Comando.Gavetas(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Gerenciador_NFe
                            _oComando.CommandText = Comando.GerenciadorNFeLoja(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Gerenciador_Tef
                            _oComando.CommandText = Comando.GerenciadorTEFLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Grupos_de_Comissao
                            _oComando.CommandText = Comando.GrupoComissao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Impressoras_de_Cheques
                            _oComando.CommandText = Comando.ImpressorasChequeLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Impressoras_Fiscais
                            _oComando.CommandText = Comando.ImpressorasFiscalLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Milhagem_Premios
                            _oComando.CommandText = Comando.MilhagemPremio(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.PBM
                            _oComando.CommandText = Comando.PBMLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Tipo_de_Livro
                            _oComando.CommandText = Comando.TipoLivro(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                            _oComando.CommandText = Comando.ViaAplicacao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Motivo_do_Estorno
                            _oComando.CommandText = Comando.MotivoEstorno(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tipo_de_Receituario
                            _oComando.CommandText = Comando.TipoReceituario(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.MVA
                            _oComando.CommandText = Comando.MVA(PesquisaTextBox.Text.Trim)

                        ' Product details uses no query here: FormBrowser gets the search text and
                        ' a status filter and runs the search itself.
                        Case Tb_Auxiliares.Detalhes_de_Produtos

                            ' With neither radio button checked, sStatus keeps whatever
                            ' FormBrowser starts with.
                            If AtivoRadioButton.Checked = True Then
                                oForm.sStatus = "A"
                            ElseIf InativoRadioButton.Checked = True Then
                                oForm.sStatus = "I"
                            End If

                            oForm.sPesquisa = PesquisaTextBox.Text.Trim
                            oForm.iTipo = _iTipo
                            oForm.ShowDialog()
                            ' Same pick-or-retry handling as the query path below: a row closes
                            ' this form, and no row clears the box and refocuses it.
                            _drPesquisa = oForm.drPesquisa

                            If _drPesquisa IsNot Nothing Then
                                sair()
                            Else
                                PesquisaTextBox.Text = String.Empty
                                PesquisaTextBox.Select()
                            End If

                    End Select

                    ' Skips the query when no branch set a command text. In VB a Nothing string
                    ' also compares equal to String.Empty here, so a text that was never assigned
                    ' skips it too.
                    If _oComando.CommandText <> String.Empty Then

                        ' A fresh table is needed so that rows from an earlier search do not mix
                        ' with this one.
                        _dtPesquisa = New DataTable

                        ' The browser opens only when the read reports success and returns at
                        ' least one row. AndAlso keeps the row count from being read after a
                        ' failed read.
                        If _oAdo.GenericReadSql(_dtPesquisa, _oComando, "TB_PESQUISA", Nothing, True) AndAlso _dtPesquisa.Rows.Count > 0 Then
                            ' Only this path passes a DataTable, because the product-details path
                            ' lets FormBrowser query for itself.
                            oForm.DataTable = _dtPesquisa
                            oForm.iTipo = _iTipo
                            oForm.ShowDialog()
                            _drPesquisa = oForm.drPesquisa

                            If _drPesquisa IsNot Nothing Then
                                sair()
                            Else
                                PesquisaTextBox.Text = String.Empty
                                PesquisaTextBox.Select()
                            End If

                        Else
                            ' Covers both a failed read and an empty result, using the label text,
                            ' for example "<description> Não Localizado .".
                            MessageBox.Show(Me, lblPesquisa.Text & " Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                    End If

                ' F9 closes the form with _drPesquisa still Nothing from the reset above.
                Case Keys.F9
                    sair()

            End Select
        Catch ex As Exception
            ' Errors from building or running the query are shown and the form stays open.
            MessageBox.Show(Me, ex.Message, "Erro ProcuraTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposes the browser on every path, including after an exception, because each
            ' search creates a new instance.
            oForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Empty handler; typing alone never starts a search, only Enter does.
    ''' </summary>
    Private Sub PesquisaTextBox_TextChanged(sender As Object, e As EventArgs) Handles PesquisaTextBox.TextChanged

    End Sub
End Class
