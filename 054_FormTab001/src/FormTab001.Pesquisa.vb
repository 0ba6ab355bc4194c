' Looks up records of the auxiliary table chosen in TabelaComboBox and loads them into the edit
' fields. Procurar builds the query for that table on the shared _oComando, reads it through _oAdo
' into _dtPesquisa, and lets the user pick a row in a FormBrowser dialog. It then hands that row
' in _drPesquisa to PreencheTela, which copies its first _iColunas columns into the fields; two
' tables open their own dialogs instead. PreencheLabel sets the captions that say what the generic
' complement and auxiliary fields mean for each table. Key handlers move focus on Enter, filter or
' format typed values by table, and check group and classification codes against the database.
' Every query reuses _oComando and most reuse _dtPesquisa, so each step overwrites what the
' previous one left there.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

#Region "Atributos"

#End Region

#Region "Métodos Privados"
    ''' <summary>
    ''' Pega Dados do Select e Retorna um DataRow
    ''' </summary>
    Private Sub PegaDados()
        ' The result table and row are reset before reading. If the read fails, returns no rows or
        ' throws, _drPesquisa stays Nothing, and callers can test that to know nothing was found.
        Try
            _dtPesquisa = New DataTable
            _drPesquisa = Nothing
            ' Selecao runs first, and the read then executes whatever command text and parameters
            ' _oComando holds afterwards.
            Me.Selecao()
            If _oAdo.GenericReadSql(_dtPesquisa, _oComando, "Detalhe") Then
                If _dtPesquisa.Rows.Count > 0 Then
                    ' Only the first row is kept; any further rows the query returns are ignored.
                    _drPesquisa = _dtPesquisa.Rows(0)
                End If
            End If
        Catch ex As Exception
            ' Errors are shown and swallowed, so the caller carries on with _drPesquisa still
            ' Nothing.
            MessageBox.Show(Me, ex.Message, "Erro PegaDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Seta as Descrições dos Campos Labels do Form
    ''' </summary>
    Private Sub PreencheLabel()
        ' Both captions start empty, so a table with no Case below clears the captions left by the
        ' previously selected table instead of keeping them.
        Dim sRelacaoComplemento As String = New String(String.Empty)
        Dim sAuxiliar As String = New String(String.Empty)
        Dim sFlagOperacao As String = New String(String.Empty)
        Try
            ' _iColunas is zeroed here. PreencheTela copies only the first _iColunas columns, so
            ' while it stays at zero no column reaches the screen. Procurar sets it to 4 for
            ' Acompanhamento.
            _iColunas = 0
            ' The UF caption is hidden by default and shown again only for the two interstate ICMS
            ' tables.
            DscCodigoLabel.Visible = False
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    sRelacaoComplemento = "Com/Sem"
                    sAuxiliar = "Grupo de Produtos"
                Case Tb_Auxiliares.Apresentacao_do_Produto
                    sRelacaoComplemento = "Grupo do Produto"
                ' These four tables share one active/inactive caption and leave the auxiliary
                ' caption empty.
                Case Tb_Auxiliares.Arquivo_Magnetico, Tb_Auxiliares.Consulta_de_Cheque, Tb_Auxiliares.PBM, Tb_Auxiliares.eCommerce
                    sRelacaoComplemento = "A-Ativo / I-Inativo"
                Case Tb_Auxiliares.Balancas
                    sRelacaoComplemento = "Enviar Preço (S/N)"
                    sAuxiliar = "Configuração"
                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    sRelacaoComplemento = "Cpa/Transf/Vda/Dev/Brinde/Out"
                    sAuxiliar = "Entrada / Saída"
                Case Tb_Auxiliares.Gerenciador_NFe
                    sRelacaoComplemento = "A-Ativo / I-Inativo"
                    sAuxiliar = "Integração"
                Case Tb_Auxiliares.Gerenciador_Tef
                    sRelacaoComplemento = "A-Ativo / I-Inativo"
                    sAuxiliar = "Rede / Cartão"
                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Interestadual_SAIDA
                    sRelacaoComplemento = "Alíquota"
                    DscCodigoLabel.Text = "UF"
                    DscCodigoLabel.Visible = True
                Case Tb_Auxiliares.ICMS_Relacionado
                    sRelacaoComplemento = "ESTADO"
                Case Tb_Auxiliares.Impressoras_de_Cheques, Tb_Auxiliares.Impressoras_Fiscais
                    sRelacaoComplemento = "Configuração Padrão (S/N)"
                    sAuxiliar = "Configuração"
                Case Tb_Auxiliares.Linhas_de_Produto
                    sRelacaoComplemento = "Permite Desconto (S/N)"
                    sAuxiliar = "Limitador %"
                Case Tb_Auxiliares.Milhagem_Premios
                    sRelacaoComplemento = "Quantidade Atingida"
                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    sRelacaoComplemento = "Acerto/Entrada/Saída"
                    sAuxiliar = "Psicoprótico (S/N)"
                Case Tb_Auxiliares.MVA
                    sRelacaoComplemento = "Aliquota Estadual"
                    sAuxiliar = "Aliquota InterEstadual"
            End Select

            ' The same text goes to both complement captions. The flag field gets no caption here.
            RelacaoComplementoLabel.Text = sRelacaoComplemento
            Complemento2Label.Text = sRelacaoComplemento
            Auxiliar2Label.Text = sAuxiliar

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheLabel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Preenchimento da Tela
    ''' </summary>
    Private Sub PreencheTela()
        Try
            ' F4 is enabled, and HabCampo runs before any value is copied.
            F4Button.Enabled = True

            Me.HabCampo()
            ' Column positions map to fields: 0 is the code, 1 the description, 2 the complement,
            ' 3 the auxiliary value and 4 the flag. With _iColunas = 4, as Procurar sets for
            ' Acompanhamento, columns 0 to 3 are copied and the flag field keeps what it had.
            ' Columns past 4 are never read.
            For i As Integer = 0 To _iColunas - 1
                Select Case i
                    Case 0
                        CodigoTextBox.Text = CStr(_drPesquisa(0))
                    Case 1
                        DescricaoTextBox.Text = _drPesquisa(1).ToString
                    Case 2
                        ' For MVA the complement column is shown with two decimals through
                        ' objAUX.FormatDec; every other table shows the raw text.
                        If TabelaComboBox.SelectedValue = Tb_Auxiliares.MVA Then
                            ComplementoMaskedTextBox.Text = objAUX.FormatDec(_drPesquisa(2).ToString, 2, True)
                        Else
                            ComplementoMaskedTextBox.Text = _drPesquisa(2).ToString
                        End If
                    Case 3
                        ' The auxiliary column is formatted to two decimals for MVA and both
                        ' interstate ICMS tables. ICMS_Relacionado, whose auxiliary input is also
                        ' filtered while typing, is shown as raw text.
                        If TabelaComboBox.SelectedValue = Tb_Auxiliares.MVA OrElse TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_ENTRADA OrElse TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Interestadual_SAIDA Then
                            AuxiliarTextBox.Text = objAUX.FormatDec(_drPesquisa(3).ToString, 2, True)
                        Else
                            AuxiliarTextBox.Text = _drPesquisa(3).ToString
                        End If
                    Case 4
                        FlagOperacaoTextBox.Text = _drPesquisa(4).ToString
                End Select
            Next

            ' Focus ends on the description, the field filled by column 1.
            DescricaoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro preenchetela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Procura  registro no browser
    ''' </summary>
    Private Sub Procurar()

        '=======================================================================
        'Formularios Que Fazem Inserção e Deleção de Registro(Formularioes Próprios)
        '=======================================================================

        Dim oForm As DetalheProdutoForm = New DetalheProdutoForm

        ' Both dialog forms are created on every search, even when neither is shown. They are
        ' disposed in the Finally block, which also runs on each Exit Sub below.
        Dim oForm2 As Almevik.FormCep001 = New Almevik.FormCep001

        '=======================================================================
        'Fim Formularioes Próprios
        '=======================================================================

        Try
            _dtPesquisa = New DataTable

            ' The screen is cleared before the table check, so a search with no table selected
            ' still empties the fields.
            Me.LimpaTela()

            ' An empty combo text stops the search with a notice and no query.
            If TabelaComboBox.Text = String.Empty Then
                MessageBox.Show(Me, "Selecione Uma Tabela!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Each Case only prepares the shared _oComando. Tables scoped to the current store
                ' also replace the parameter list with @CODLOJA taken from drEmpresa("COD_LOJA"),
                ' while the other Cases leave the list as it was.
                Select Case TabelaComboBox.SelectedValue

                    Case Tb_Auxiliares.Cadastro_CEP
                        '=======================================================================
                        'Formularios Próprios 
                        '=======================================================================
                        oForm2.bF4 = True
                        ' Cadastro_CEP is kept in its own dialog, opened with bF4 set. After it
                        ' closes, Inativar runs and the search ends without any query.
                        oForm2.ShowDialog()
                        Me.Inativar()
                        Exit Sub
                        '=======================================================================
                        'Fim Formularioes Próprios
                        '=======================================================================

                    Case Tb_Auxiliares.Atributo_1
                        _oComando.CommandText = Comando.Atributo1(String.Empty)

                    Case Tb_Auxiliares.Atributo_2
                        _oComando.CommandText = Comando.Atributo2(String.Empty)

                    Case Tb_Auxiliares.Classificacao_Fiscal
                        ' Classificacao_Fiscal is the one query built by StringConexao rather than
                        ' Comando, passing the store code by name.
                        _oComando.CommandText = StringConexao.Classificacao(String.Empty, String.Empty, String.Empty, sCodLoja:=ProPublicas.sCodLoja)

                    Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                        _oComando.CommandText = Comando.CFOP(String.Empty)

                    Case Tb_Auxiliares.eCommerce
                        _oComando.CommandText = Comando.eCommerceLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Endereços_de_Produtos
                        _oComando.CommandText = Comando.EnderecoProduto(String.Empty)

                    Case Tb_Auxiliares.Grupo_de_Clientes
                        _oComando.CommandText = Comando.GrupoCliente(String.Empty)

                    Case Tb_Auxiliares.Grupo_de_Produtos
                        _oComando.CommandText = Comando.GrupoProduto(String.Empty)

                    Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA
                        ' Both interstate ICMS tables run the same query and differ only in
                        ' @FLAGINTERESTADUAL: E for ENTRADA and S for SAIDA.
                        _oComando.CommandText = Comando.ICMSEntradaSaida(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@FLAGINTERESTADUAL", "E")
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.ICMS_Interestadual_SAIDA
                        _oComando.CommandText = Comando.ICMSEntradaSaida(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@FLAGINTERESTADUAL", "S")
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.ICMS_Relacionado
                        _oComando.CommandText = Comando.IcmsRelacionado(String.Empty, String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Linhas_de_Produto
                        _oComando.CommandText = Comando.LinhaProduto(String.Empty)

                    Case Tb_Auxiliares.Ocorrencias_de_Estoque
                        _oComando.CommandText = Comando.OcorrenciaEstoque(String.Empty)

                    Case Tb_Auxiliares.Setor_de_Clientes
                        _oComando.CommandText = Comando.SetorClientes(String.Empty)

                    Case Tb_Auxiliares.Situacao_Tributaria
                        _oComando.CommandText = Comando.SituacaoTributaria(String.Empty)

                    Case Tb_Auxiliares.Tipo_de_Documento
                        _oComando.CommandText = Comando.TipoDocumento(String.Empty)

                    Case Tb_Auxiliares.Tipos_de_Produtos
                        _oComando.CommandText = Comando.TipoProduto(String.Empty)

                    Case Tb_Auxiliares.Tipos_de_Clientes
                        _oComando.CommandText = Comando.TipoCliente(String.Empty)

                    Case Tb_Auxiliares.Tipos_de_Fornecedor
                        _oComando.CommandText = Comando.TipoFornecedor(String.Empty)

                    Case Tb_Auxiliares.Tributos
                        _oComando.CommandText = Comando.Tributos(String.Empty)

                    Case Tb_Auxiliares.Unidade_de_Produto
                        _oComando.CommandText = Comando.UnidadeProduto(String.Empty)

                    Case Tb_Auxiliares.Unidades_da_Federacao
                        _oComando.CommandText = Comando.UnidadesFederecao(String.Empty)

                    Case Tb_Auxiliares.Acompanhamento
                        _oComando.CommandText = Comando.AcompProduto(String.Empty)
                        ' Acompanhamento is the only Case here that sets _iColunas, to 4, so
                        ' PreencheTela copies code, description, complement and auxiliary.
                        _iColunas = 4

                    Case Tb_Auxiliares.Apresentacao_do_Produto
                        _oComando.CommandText = Comando.ApresentacaoProduto(String.Empty)

                    Case Tb_Auxiliares.Arquivo_Magnetico
                        _oComando.CommandText = Comando.ArquivoMagneticoLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Balancas
                        _oComando.CommandText = Comando.Balanca(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Consulta_de_Cheque
                        _oComando.CommandText = Comando.ConsultaChequeLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Detalhes_de_Produtos
                        ' Detalhes_de_Produtos likewise uses its own dialog, then Inativar, and
                        ' returns without a search.
                        oForm.ShowDialog()
                        Me.Inativar()
                        Exit Sub

                    Case Tb_Auxiliares.Gavetas
                        _oComando.CommandText = Comando.Gavetas(String.Empty)

                    Case Tb_Auxiliares.Gerenciador_NFe
                        _oComando.CommandText = Comando.GerenciadorNFeLoja(String.Empty)

                    Case Tb_Auxiliares.Gerenciador_Tef
                        _oComando.CommandText = Comando.GerenciadorTEFLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Grupos_de_Comissao
                        _oComando.CommandText = Comando.GrupoComissao(String.Empty)

                    Case Tb_Auxiliares.Impressoras_de_Cheques
                        _oComando.CommandText = Comando.ImpressorasChequeLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Impressoras_Fiscais
                        _oComando.CommandText = Comando.ImpressorasFiscalLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Milhagem_Premios
                        _oComando.CommandText = Comando.MilhagemPremio(String.Empty)

                    Case Tb_Auxiliares.PBM
                        _oComando.CommandText = Comando.PBMLoja(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        End With

                    Case Tb_Auxiliares.Tipo_de_Livro
                        _oComando.CommandText = Comando.TipoLivro(String.Empty)

                    Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                        _oComando.CommandText = Comando.ViaAplicacao(String.Empty)

                    Case Tb_Auxiliares.Motivo_do_Estorno
                        _oComando.CommandText = Comando.MotivoEstorno(String.Empty)
                    Case Tb_Auxiliares.Tipo_de_Receituario
                        _oComando.CommandText = Comando.TipoReceituario(String.Empty)
                    Case Tb_Auxiliares.MVA
                        _oComando.CommandText = Comando.MVA(String.Empty)
                End Select
            End If

            ' A new browser is built for each search, and iTipo receives the selected table code.
            _oBrownser = New FormBrowser

            ' The result table is replaced again just before the read.
            _dtPesquisa = New DataTable
            _oBrownser.iTipo = TabelaComboBox.SelectedValue

            ' The read runs only when the command has text.
            If Not _oComando.CommandText = String.Empty Then

                If _oAdo.GenericReadSql(_dtPesquisa, _oComando, "Tabela") Then

                    ' Rows go to the browser only when the read succeeded and returned at least
                    ' one row. Otherwise control falls through to the insert path below.
                    If _dtPesquisa.Rows.Count > 0 Then
                        _oBrownser.DataTable = _dtPesquisa
                        _oBrownser.ShowDialog(Me)

                        _drPesquisa = Nothing
                        ' The chosen row is taken before the browser is disposed. If the user
                        ' chose nothing, the first row read is loaded instead, so a non-empty
                        ' result ends with a record on screen either way.
                        _drPesquisa = _oBrownser.drPesquisa
                        _oBrownser.Dispose()

                        If Not _drPesquisa Is Nothing Then
                            Me.PreencheTela()
                            Exit Sub
                        Else
                            _drPesquisa = _dtPesquisa(0)
                            Me.PreencheTela()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' Reached when there was no command text, the read failed or it returned no rows. F4
            ' is turned on if it was off and no row is loaded.
            If F4Button.Enabled = False AndAlso _drPesquisa Is Nothing Then
                F4Button.Enabled = True
            End If
            ' The insert button's handler is then run directly, with placeholder sender and
            ' arguments, so an empty search leads straight to the insert path.
            InserirButton_Click(New Object, New System.EventArgs)

        Catch ex As Exception
            ' Errors are shown, and the Finally block still disposes both dialogs.
            MessageBox.Show(Me, ex.Message, "Erro Procurar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            oForm.Dispose()
            oForm2.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fechar o Form
    ''' </summary>
    Private Sub Sair()
        ' Closing goes through the normal form close, so any closing handlers of the form still
        ' run.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Verifica se um Grupo de produtos existe na tabela Grupo_de_Produtos
    ''' </summary>
    ''' <returns>Um Grupo de Produtos Existente !</returns>
    Private Function VerGrupoProd() As Boolean
        ' Only the command text is set here. The caller must already have put @CODGRUPOPRODUTO in
        ' _oComando.Parameters, as both Enter handlers below do just before calling. The read
        ' overwrites the shared _dtPesquisa.
        Try
            Dim bRetorno As Boolean = True
            _dtPesquisa = New DataTable
            _oComando.CommandText = StringConexao.SelectGrupoProduto
            ' The read's result is not tested; a failed read leaves the new table empty, which
            ' counts as not found.
            _oAdo.GenericReadSql(_dtPesquisa, _oComando, "Grupo")
            ' Any row at all means the group exists; zero rows gives False.
            If _dtPesquisa.Rows.Count <= 0 Then
                bRetorno = False
            End If
            Return bRetorno
        Catch ex As Exception
            ' On an exception the message is shown and the function ends without a Return, so it
            ' yields False, the Boolean default.
            MessageBox.Show(Me, ex.Message, "Erro VerGrupoProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Verifica se um Cest Esta Associado a algum Ncm_Original Existente !
    ''' </summary>
    ''' <returns>true se existir o Cest</returns>
    Private Function VerificaCest() As Boolean
        ' bRetorno starts False. In this method it means a lookup is needed, not the final answer.
        Dim bRetorno As Boolean
        Dim dtAux As DataTable = New DataTable
        Try
            ' _drClasFis caches the last classification row found. When its DSC_CLASSIFICACAO
            ' equals the trimmed code typed, the database is skipped. Example: with 1234 cached,
            ' typing " 1234 " returns True at once, while typing 1235 runs the query. With no
            ' cached row the query always runs.
            If _drClasFis IsNot Nothing Then
                If _drClasFis("DSC_CLASSIFICACAO") <> CodigoTextBox.Text.Trim Then
                    bRetorno = True
                End If
            Else
                bRetorno = True
            End If

            If bRetorno Then
                _oComando.CommandText = Comando.SelectDscClasFis()
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@DSCCLASSIFICACAO", CodigoTextBox.Text.Trim)
                End With
                ' A found row replaces the cache, and the code is accepted.
                If _oAdo.GenericReadSql(dtAux, _oComando, "cLASfIS") AndAlso dtAux.Rows.Count > 0 Then
                    _drClasFis = dtAux(0)
                    Return True
                Else
                    ' When no row is found, the cache is cleared and a warning is shown. Focus
                    ' goes back to the code field, or to the description when the code is locked,
                    ' and Exit Function returns False.
                    _drClasFis = Nothing
                    MessageBox.Show(Me, "NCM Informado Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If CodigoTextBox.Enabled Then
                        CodigoTextBox.Select()
                        CodigoTextBox.SelectAll()
                    Else
                        DescricaoTextBox.Select()
                        DescricaoTextBox.SelectAll()
                    End If
                    Exit Function
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            ' Unlike the other methods here, errors are not shown but rethrown with the method
            ' name prefixed, so the caller decides how to report them.
            Throw New Exception("Erro VerificaCest" & vbCrLf & ex.Message)
        End Try
    End Function

#End Region

#Region "Eventos"
    ''' <summary>
    ''' Evento KeyDown do TextBox Auxiliar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AuxiliarTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AuxiliarTextBox.KeyDown
        Try
            ' On Enter, focus first moves on: to the flag field if visible, else to the code if
            ' editable, else to the description.
            If e.KeyValue = Keys.Enter Then
                If FlagOperacaoTextBox.Visible Then
                    FlagOperacaoTextBox.Select()
                ElseIf CodigoTextBox.Enabled Then
                    CodigoTextBox.Select()
                Else
                    DescricaoTextBox.Select()
                End If

                ' For Acompanhamento the auxiliary field holds a product group code. It is put in
                ' the parameter VerGrupoProd expects. An unknown code is cleared and focus brought
                ' back here, undoing the move above.
                If TabelaComboBox.SelectedValue = Tb_Auxiliares.Acompanhamento Then
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOPRODUTO", AuxiliarTextBox.Text.Trim)
                    End With
                    If VerGrupoProd() = False Then
                        MessageBox.Show("Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        AuxiliarTextBox.Text = String.Empty
                        AuxiliarTextBox.Select()
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AuxiliarTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region "Eventos KeyPress"
    ''' <summary>
    ''' Formata o TextBox Auxiliar no Evento KeyPress
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AuxiliarTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AuxiliarTextBox.KeyPress

        Try
            ' Typing in the auxiliary field is filtered by table; tables with no Case accept any
            ' key.
            Select Case CInt(TabelaComboBox.SelectedValue)

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    ' The key is upper-cased in place, so e and s are accepted as E and S. Control
                    ' keys such as Backspace still pass, and every other key is dropped.
                    e.KeyChar = Char.ToUpper(e.KeyChar)
                    If Not (e.KeyChar = "E" OrElse e.KeyChar = "S" OrElse Char.IsControl(e.KeyChar)) Then
                        e.Handled = True
                    End If

                Case Tb_Auxiliares.ICMS_Interestadual_SAIDA, Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Relacionado, Tb_Auxiliares.MVA
                    ' Formatting starts only once the field has text, so the first key typed is
                    ' not passed to FormatVal.Valor. These tables use iCasasVlr decimals.
                    If Not AuxiliarTextBox.Text = String.Empty Then
                        Call FormatVal.Valor(e, AuxiliarTextBox, False, iCasasVlr)
                    End If

                Case Tb_Auxiliares.Linhas_de_Produto
                    If Not AuxiliarTextBox.Text = String.Empty Then
                        ' Linhas_de_Produto uses a fixed two decimals for its limit percentage.
                        Call FormatVal.Valor(e, AuxiliarTextBox, False, 2)
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AuxiliarTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Retorna a cor branca ao Campo quando se digita nele
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Campos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
         CodigoTextBox.KeyPress, AuxiliarTextBox.KeyPress, DescricaoTextBox.KeyPress, FlagOperacaoTextBox.KeyPress, ComplementoMaskedTextBox.KeyPress
        Try
            ' Five fields share this handler: typing restores a white background on whichever
            ' field raised the event. Because sender is typed Object, BackColor is read and set
            ' through late binding. The code and auxiliary fields also have their own KeyPress
            ' handlers.
            If CType(sender.BackColor, System.Drawing.Color) <> System.Drawing.Color.White Then
                sender.BackColor = System.Drawing.Color.White
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region "Eventos KeyDown"

    Private Sub CodigoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodigoTextBox.KeyDown
        Try
            ' Enter on the code moves focus to the description.
            If e.KeyValue = Keys.Enter Then
                DescricaoTextBox.Select()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CodigoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' FormatVal Nas Linhas Que Chamam o Evento KeyPress da Função FormatVal
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CodigoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodigoTextBox.KeyPress
        Try
            ' Only for ICMS_Relacionado is the code field passed through FormatVal.Valor with
            ' iCasasVlr decimals. Unlike the auxiliary field, this applies from the first key. The
            ' event arrives as plain EventArgs and is passed on as it is.
            If TabelaComboBox.SelectedValue = Tb_Auxiliares.ICMS_Relacionado Then
                FormatVal.Valor(e, CodigoTextBox, False, iCasasVlr)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "CodigoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ComplementoMaskedTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComplementoMaskedTextBox.KeyDown
        Dim strNumerico As String = String.Empty
        Try
            ' Enter moves focus to the auxiliary field when it is enabled, else to the code, else
            ' to the description.
            If e.KeyValue = Keys.Enter Then
                If AuxiliarTextBox.Enabled Then
                    AuxiliarTextBox.Select()
                ElseIf CodigoTextBox.Enabled Then
                    CodigoTextBox.Select()
                Else
                    DescricaoTextBox.Select()
                End If

                ' For Apresentacao_do_Produto the complement holds a product group code, checked
                ' the same way as the auxiliary field for Acompanhamento. An unknown code is
                ' cleared and focus returns here.
                If TabelaComboBox.SelectedValue = Tb_Auxiliares.Apresentacao_do_Produto Then
                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOPRODUTO", ComplementoMaskedTextBox.Text.Trim)
                    End With
                    If VerGrupoProd() = False Then
                        MessageBox.Show(Me, "Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ComplementoMaskedTextBox.Text = String.Empty
                        ComplementoMaskedTextBox.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComplementoMaskedTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
