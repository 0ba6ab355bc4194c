' Handles the save, insert, delete, NCM-clearing and exit actions of a form that maintains many
' auxiliary lookup tables, chosen through TabelaComboBox and matched against Tb_Auxiliares.
' Atualiza, Cadastra and Deletar share one pattern: call ParametrosCadastra, put the table's SQL
' from Comando into the shared _oComando, then run it through _oAdo.GenericExecSqlNonQuery. After
' a successful insert or update, PegaDados reloads the data. VerAlteracao compares the edit fields
' with the loaded row _drPesquisa so the exit button can skip its confirmation when nothing
' changed. Listar_ and ObterDescricao turn an enum into value/description pairs sorted by
' description.
Imports System.ComponentModel
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data.SqlClient


Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exit button. When F4Button is disabled the form leaves at once through Inativar. Otherwise
    ''' VerAlteracao checks _iColunas fields against the loaded row. The confirmation appears only
    ''' when a field differs, and its default button is No (Button2), so pressing Enter does not
    ''' throw away edits.
    ''' </summary>
    Private Sub SairButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SairButton.Click
        Try
            If Not F4Button.Enabled Then
                Inativar()
                Exit Sub
            End If

            ' True from VerAlteracao means the fields match _drPesquisa, or no row is loaded, so
            ' there is nothing to lose.
            If VerAlteracao(_iColunas) Then
                Inativar()
            Else
                If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Inativar()
                End If

            End If
        Catch ex As Exception
            ' Any failure while checking or inactivating is shown to the user. The form stays open
            ' in that case.
            MessageBox.Show(Me, ex.Message, "Erro SairButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and runs the update for the selected table. It returns the execution result. Every
    ''' early Exit Function leaves the implicit return value at its default of False, as does an
    ''' exception caught below.
    ''' </summary>
    Private Function Atualiza() As Boolean

        Dim blnRetorno As Boolean
        Try
            blnRetorno = False

            ' The branches below only replace CommandText on the shared _oComando, so
            ' ParametrosCadastra runs first, and a False result stops before any statement is
            ' chosen or executed.
            If Not ParametrosCadastra() Then Exit Function

            ' SelectedValue is converted with CInt and matched to a Tb_Auxiliares member. A table
            ' without a Case here keeps whatever CommandText _oComando already held, so a new
            ' table needs its own branch.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    ' Acompanhamento rows need an existing product group. On failure
                    ' AuxiliarTextBox is cleared and focused so the user can enter the group
                    ' again, and nothing is executed.
                    If Not VerGrupoProd() Then
                        MessageBox.Show("Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        AuxiliarTextBox.Text = String.Empty
                        AuxiliarTextBox.Select()
                        Exit Function
                    End If

                    _oComando.CommandText = Comando.AcompanhamentoUpdate

                Case Tb_Auxiliares.Apresentacao_do_Produto
                    ' Same group check as above, but here the field cleared and focused is
                    ' ComplementoMaskedTextBox.
                    If Not VerGrupoProd() Then
                        MessageBox.Show("Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ComplementoMaskedTextBox.Text = String.Empty
                        ComplementoMaskedTextBox.Select()
                        Exit Function
                    End If

                    _oComando.CommandText = Comando.ApresentaProdutoUpdate

                Case Tb_Auxiliares.Arquivo_Magnetico
                    _oComando.CommandText = Comando.ArquivoMagneticoUpdate

                Case Tb_Auxiliares.Atributo_1
                    _oComando.CommandText = Comando.Atributo1Update

                Case Tb_Auxiliares.Atributo_2
                    _oComando.CommandText = Comando.Atributo2Update

                Case Tb_Auxiliares.Balancas
                    _oComando.CommandText = Comando.BalancaUpdate

                Case Tb_Auxiliares.Classificacao_Fiscal
                    _oComando.CommandText = Comando.ClassificacaoFiscalUpdate

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    _oComando.CommandText = Comando.CFOPUpdate

                Case Tb_Auxiliares.Consulta_de_Cheque
                    _oComando.CommandText = Comando.ConsultaChequeUpdate

                Case Tb_Auxiliares.Detalhes_de_Produtos
                    _oComando.CommandText = Comando.DetalheProdutoUpdate

                Case Tb_Auxiliares.eCommerce
                    _oComando.CommandText = Comando.eCommerceUpdate

                Case Tb_Auxiliares.Endereços_de_Produtos
                    _oComando.CommandText = Comando.EnderecoProdutoUpdate

                Case Tb_Auxiliares.Gavetas
                    _oComando.CommandText = Comando.GavetasUpdate

                Case Tb_Auxiliares.Gerenciador_NFe
                    _oComando.CommandText = Comando.GerenciadorNFeUpdate

                Case Tb_Auxiliares.Gerenciador_Tef
                    _oComando.CommandText = Comando.GerenciadorTEFUpdate

                Case Tb_Auxiliares.Grupo_de_Clientes
                    _oComando.CommandText = Comando.GrupoClienteUpdate

                Case Tb_Auxiliares.Grupos_de_Comissao
                    _oComando.CommandText = Comando.GrupoComissaoUpdate

                Case Tb_Auxiliares.Grupo_de_Produtos
                    _oComando.CommandText = Comando.GrupoProdutoUpdate

                ' Both ICMS directions, entry and exit, share one update statement.
                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Interestadual_SAIDA
                    _oComando.CommandText = Comando.ICMSEntradaSaidaUpdate

                Case Tb_Auxiliares.ICMS_Relacionado
                    _oComando.CommandText = Comando.ICMSRelacionadoUpdate

                Case Tb_Auxiliares.Impressoras_de_Cheques
                    _oComando.CommandText = Comando.ImpressorasChequeUpdate

                Case Tb_Auxiliares.Impressoras_Fiscais
                    _oComando.CommandText = Comando.ImpressorasFiscalUpdate

                Case Tb_Auxiliares.Linhas_de_Produto
                    _oComando.CommandText = Comando.LinhaProdutoUpdate

                Case Tb_Auxiliares.Milhagem_Premios
                    _oComando.CommandText = Comando.MilhagemPremiosUpdate

                Case Tb_Auxiliares.MVA
                    _oComando.CommandText = Comando.MvaInsert

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    _oComando.CommandText = Comando.OcorrenciaEstoqueUpdate

                Case Tb_Auxiliares.PBM
                    _oComando.CommandText = Comando.PBMUpdate

                Case Tb_Auxiliares.Setor_de_Clientes
                    _oComando.CommandText = Comando.SetorClientesUpdate

                Case Tb_Auxiliares.Situacao_Tributaria
                    _oComando.CommandText = Comando.SituacaoTribUpdate

                Case Tb_Auxiliares.Tipo_de_Documento
                    _oComando.CommandText = Comando.TipoDocumentoUpdate

                Case Tb_Auxiliares.Tipo_de_Livro
                    _oComando.CommandText = Comando.TipoLivroUpdate

                Case Tb_Auxiliares.Tipo_de_Receituario
                    _oComando.CommandText = Comando.TipoReceituarioUpdate

                Case Tb_Auxiliares.Tipos_de_Produtos
                    _oComando.CommandText = Comando.TipoProdutoUpdate

                Case Tb_Auxiliares.Tipos_de_Clientes
                    _oComando.CommandText = Comando.TipoClienteUpdate

                Case Tb_Auxiliares.Tipos_de_Fornecedor
                    _oComando.CommandText = Comando.TipoFabricanteUpdate

                ' Tributos cannot be edited here. The edit is abandoned through
                ' CancelarButton_Click, called with placeholder sender and args, and False is
                ' returned before any SQL runs.
                Case Tb_Auxiliares.Tributos
                    MessageBox.Show(Me, "Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CancelarButton_Click(New Object, New EventArgs)
                    Return False

                Case Tb_Auxiliares.Unidade_de_Produto
                    _oComando.CommandText = Comando.UnidadeProdutoUpdate

                Case Tb_Auxiliares.Unidades_da_Federacao
                    _oComando.CommandText = Comando.UFUpdate

                Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                    _oComando.CommandText = Comando.ViaAplicacaoUpdate

            End Select

            ' An exception thrown while executing lands in the Catch below, so blnRetorno stays
            ' False and PegaDados is skipped.
            blnRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

            If blnRetorno Then
                ' Data is reloaded only after a successful execution, so a failed save leaves the
                ' screen showing what the user typed.
                PegaDados()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Atualiza", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return blnRetorno

    End Function

    ''' <summary>
    ''' Insert counterpart of Atualiza. It adds a UF existence check for the ICMS tables and turns a
    ''' duplicate-key SQL error into a friendly message. It returns the execution result, and False
    ''' on every early exit or error.
    ''' </summary>
    Private Function Cadastra() As Boolean

        ' Used only by the ICMS branch, to receive the rows of the UF lookup.
        Dim dtImposto As New DataTable
        Dim blnRetorno As Boolean

        Try
            blnRetorno = False

            If Not ParametrosCadastra() Then Exit Function

            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento

                    ' An Acompanhamento insert needs an existing product group. On failure
                    ' AuxiliarTextBox is cleared and focused, and the insert is skipped.
                    If Not VerGrupoProd() Then
                        MessageBox.Show("Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        AuxiliarTextBox.Text = String.Empty
                        AuxiliarTextBox.Select()
                        Exit Function
                    End If

                    _oComando.CommandText = Comando.AcompProdutoInsert

                Case Tb_Auxiliares.Apresentacao_do_Produto

                    ' Apresentação inserts apply the same group check, clearing
                    ' ComplementoMaskedTextBox instead.
                    If Not VerGrupoProd() Then
                        MessageBox.Show("Grupo Não Cadastrado, Informe um Grupo Válido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ComplementoMaskedTextBox.Text = String.Empty
                        ComplementoMaskedTextBox.Select()
                        Exit Function
                    End If

                    _oComando.CommandText = Comando.ApresentaProdutoInsert

                Case Tb_Auxiliares.Arquivo_Magnetico
                    _oComando.CommandText = Comando.ArqMagneticaoInsert

                Case Tb_Auxiliares.Atributo_1
                    _oComando.CommandText = Comando.Atributo1Insert

                Case Tb_Auxiliares.Atributo_2
                    _oComando.CommandText = Comando.Atributo2Insert

                Case Tb_Auxiliares.Balancas
                    _oComando.CommandText = Comando.BalancaInsert

                Case Tb_Auxiliares.Classificacao_Fiscal
                    _oComando.CommandText = Comando.ClassificacaoFiscalInsert

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    _oComando.CommandText = Comando.CFOPInsert

                Case Tb_Auxiliares.Consulta_de_Cheque
                    ' This table takes its insert text from StringConexao, not Comando.
                    _oComando.CommandText = StringConexao.InsertConsultaCheque

                Case Tb_Auxiliares.eCommerce
                    _oComando.CommandText = Comando.eCommerceInsert

                Case Tb_Auxiliares.Endereços_de_Produtos
                    _oComando.CommandText = Comando.EnderecoProdutoInsert

                Case Tb_Auxiliares.Gavetas
                    _oComando.CommandText = Comando.GavetasInsert

                Case Tb_Auxiliares.Gerenciador_NFe
                    _oComando.CommandText = Comando.GerenciadorNFeInsert

                Case Tb_Auxiliares.Gerenciador_Tef
                    _oComando.CommandText = Comando.GerenciadorTEFInsert

                Case Tb_Auxiliares.Grupo_de_Clientes
                    _oComando.CommandText = Comando.GrupoClienteInsert

                Case Tb_Auxiliares.Grupos_de_Comissao
                    _oComando.CommandText = Comando.GrupoComissaoInsert

                Case Tb_Auxiliares.Grupo_de_Produtos
                    _oComando.CommandText = Comando.GrupoProdutoInsert

                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Interestadual_SAIDA
                    ' CommandText is first set to a UF lookup built from the trimmed code, so " SP
                    ' " is searched as "SP". The insert text replaces it only when GenericReadSql
                    ' succeeds and returns at least one row into dtImposto. Otherwise the user is
                    ' warned, focus returns to the code field, and nothing is inserted.
                    _oComando.CommandText = Comando.UnidadesFederecao(CodigoTextBox.Text.Trim)

                    If _oAdo.GenericReadSql(dtImposto, _oComando, "UF") AndAlso
                        dtImposto.Rows.Count > 0 Then
                        _oComando.CommandText = Comando.ICMSEntradaSaidaInsert
                    Else
                        MessageBox.Show(Me, "UF Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        CodigoTextBox.Select()
                        Exit Function
                    End If

                Case Tb_Auxiliares.ICMS_Relacionado
                    _oComando.CommandText = Comando.ICMSRelacionadoUpdate

                Case Tb_Auxiliares.Impressoras_de_Cheques
                    _oComando.CommandText = Comando.ImpressorasChequeInsert

                Case Tb_Auxiliares.Impressoras_Fiscais
                    _oComando.CommandText = Comando.ImpressorasFiscalInsert

                Case Tb_Auxiliares.Linhas_de_Produto
                    _oComando.CommandText = Comando.LinhaProdutoInsert

                Case Tb_Auxiliares.Motivo_do_Estorno
                    _oComando.CommandText = Comando.MotivoEstornoInsert

                Case Tb_Auxiliares.Milhagem_Premios
                    _oComando.CommandText = Comando.MilhagemPremioInsert

                Case Tb_Auxiliares.MVA
                    _oComando.CommandText = Comando.MvaInsert

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    _oComando.CommandText = Comando.OcorrenciaEstoqueInsert

                Case Tb_Auxiliares.PBM
                    _oComando.CommandText = Comando.PBMInsert

                Case Tb_Auxiliares.Setor_de_Clientes
                    _oComando.CommandText = Comando.SetorClientesInsert

                Case Tb_Auxiliares.Situacao_Tributaria
                    _oComando.CommandText = Comando.SituacaoTributariaInsert

                ' Tributos inserts are refused. Unlike Atualiza, the edit is not cancelled here;
                ' the method just returns False.
                Case Tb_Auxiliares.Tributos
                    MessageBox.Show(Me, "Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function

                Case Tb_Auxiliares.Tipos_de_Clientes
                    _oComando.CommandText = Comando.TipoClienteInsert

                Case Tb_Auxiliares.Tipo_de_Documento
                    _oComando.CommandText = Comando.TipoDocumentoInsert

                Case Tb_Auxiliares.Tipo_de_Receituario
                    _oComando.CommandText = Comando.TipoReceituarioInsert

                Case Tb_Auxiliares.Tipos_de_Fornecedor
                    _oComando.CommandText = Comando.TipoFornecedorInsert

                Case Tb_Auxiliares.Tipo_de_Livro
                    _oComando.CommandText = Comando.TipoLivroInsert

                Case Tb_Auxiliares.Tipos_de_Produtos
                    _oComando.CommandText = Comando.TipoProdutoInsert

                Case Tb_Auxiliares.Unidade_de_Produto
                    _oComando.CommandText = Comando.UnidadeProdutoInsert

                Case Tb_Auxiliares.Unidades_da_Federacao
                    _oComando.CommandText = Comando.UFInsert

                Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                    _oComando.CommandText = Comando.ViaAplicacaoInsert

            End Select

            ' Runs the chosen insert. A duplicate key surfaces as an SqlException caught below,
            ' leaving blnRetorno False.
            blnRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

            If blnRetorno Then
                ' Reloads only after a successful insert.
                PegaDados()
            End If

        Catch ex As SqlException

            ' SQL Server error 2627 is a primary-key or unique-constraint violation. It is
            ' reported as "already exists", using the combo's text as the table name, and focus
            ' goes back to the code field. The method returns False.
            If ex.Number = 2627 Then
                MessageBox.Show(TabelaComboBox.Text & " já Existe.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                CodigoTextBox.Select()
                Exit Function
            End If
            ' Any other SQL error is shown with the server's message, and the method returns
            ' False.
            MessageBox.Show(Me, ex.Message, "Erro Cadastro (SQL)", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            ' Non-SQL failures are shown with a different caption, which helps tell them apart
            ' from SQL errors.
            MessageBox.Show(Me, ex.Message, "Erro Cadastra", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return blnRetorno

    End Function

    ''' <summary>
    ''' Deletes the current record of the selected table and returns the execution result. Several
    ''' tables append Comando.DeletaTabdiv output after their main delete, so one command text
    ''' carries every statement and a single GenericExecSqlNonQuery call sends them together.
    ''' </summary>
    Private Function Deletar() As Boolean

        Dim blnRetorno As Boolean = False
        Dim dtSub As New DataTable
        ' Passed to VerificaLinha. Whatever text it holds afterwards is placed in front of the
        ' product-line delete.
        Dim strErrorNCM As String = String.Empty

        Try
            ' Prepares the shared _oComando before a delete statement is chosen.
            ParametrosCadastra()

            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    _oComando.CommandText = Comando.AcompanhamentoDelete

                Case Tb_Auxiliares.Apresentacao_do_Produto
                    _oComando.CommandText = Comando.ApresentaProdutoDelete

                Case Tb_Auxiliares.Arquivo_Magnetico
                    _oComando.CommandText = Comando.ArquivoMagneticoDelete

                Case Tb_Auxiliares.Atributo_1
                    _oComando.CommandText = Comando.Atributo1Delete
                    ' The DeletaTabdiv text is concatenated straight onto the delete with no
                    ' separator. The pieces from Comando must therefore join into a valid batch.
                    ' The same pattern repeats for the other tables that append it.
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_ATRIBUTO_1", _dtLojas)

                Case Tb_Auxiliares.Atributo_2
                    _oComando.CommandText = Comando.Atributo2Delete
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_ATRIBUTO_2", _dtLojas)

                Case Tb_Auxiliares.Classificacao_Fiscal
                    _oComando.CommandText = Comando.ClassificacaoFiscalDelete
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_CLASSIFICACAO", _dtLojas)

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    _oComando.CommandText = Comando.CFOPDelete

                Case Tb_Auxiliares.Consulta_de_Cheque
                    _oComando.CommandText = Comando.ConsultaChequeDelete

                Case Tb_Auxiliares.Detalhes_de_Produtos
                    _oComando.CommandText = Comando.DetalheProdutoDelete

                Case Tb_Auxiliares.eCommerce
                    _oComando.CommandText = Comando.eCommerceDelete

                Case Tb_Auxiliares.Endereços_de_Produtos
                    _oComando.CommandText = Comando.EndProdutoDelete
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_ENDERECO_PRODUTO", _dtLojas)

                Case Tb_Auxiliares.Gavetas
                    _oComando.CommandText = Comando.GavetasDelete

                Case Tb_Auxiliares.Gerenciador_NFe
                    _oComando.CommandText = Comando.GerenciadorNFeDelete

                Case Tb_Auxiliares.Gerenciador_Tef
                    _oComando.CommandText = Comando.GerenciadorTEFDelete

                Case Tb_Auxiliares.Grupo_de_Clientes
                    _oComando.CommandText = Comando.GrupoClienteDelete

                Case Tb_Auxiliares.Grupos_de_Comissao
                    _oComando.CommandText = Comando.GrupoComissaoDelete

                Case Tb_Auxiliares.Grupo_de_Produtos
                    _oComando.CommandText = Comando.GrupoProdutoDelete
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_GRUPO_PRODUTO", _dtLojas)

                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA, Tb_Auxiliares.ICMS_Interestadual_SAIDA
                    _oComando.CommandText = Comando.ICMSInterestadualDelete

                Case Tb_Auxiliares.ICMS_Relacionado
                    _oComando.CommandText = Comando.ICMSRelacionadoDelete

                Case Tb_Auxiliares.Impressoras_de_Cheques
                    _oComando.CommandText = Comando.ImpressorasChequeDelete

                Case Tb_Auxiliares.Impressoras_Fiscais
                    _oComando.CommandText = Comando.ImpressorasFiscalDelete
                    ' Fiscal printers are the one DeletaTabdiv call here that also passes
                    ' ProPublicas.sCodLoja.
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_IMPRESSORAS_FISCAL", _dtLojas, ProPublicas.sCodLoja)

                Case Tb_Auxiliares.Linhas_de_Produto

                    ' A product line is deleted only when VerificaLinha returns True. Its output
                    ' goes first, followed by a newline, then the delete and the DeletaTabdiv
                    ' text. On False, ExcluirButton is re-enabled so the user can try again, and
                    ' False is returned.
                    If VerificaLinha(strErrorNCM) Then
                        _oComando.CommandText = strErrorNCM & vbNewLine
                        _oComando.CommandText += Comando.LinhaProdutoDelete
                        _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_LINHA_PRODUTO", _dtLojas)
                    Else
                        ExcluirButton.Enabled = True
                        Exit Function
                    End If

                Case Tb_Auxiliares.Milhagem_Premios
                    _oComando.CommandText = Comando.MilhagemPremiosDelete

                Case Tb_Auxiliares.Motivo_do_Estorno
                    _oComando.CommandText = Comando.MotivoEstornoDelete

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    _oComando.CommandText = Comando.OcorrenciaEstoqueDelete

                Case Tb_Auxiliares.PBM
                    _oComando.CommandText = Comando.PBMDelete
                    _oComando.CommandText += Comando.DeletaTabdiv(CodigoTextBox.Text, "T", 1, "TB_PBM", _dtLojas)

                Case Tb_Auxiliares.Setor_de_Clientes
                    _oComando.CommandText = Comando.SetorClienteDelete

                Case Tb_Auxiliares.Situacao_Tributaria
                    _oComando.CommandText = Comando.SituacaoTribDelete

                Case Tb_Auxiliares.Tipo_de_Documento
                    _oComando.CommandText = Comando.TipoDocumentoDelete

                Case Tb_Auxiliares.Tipo_de_Livro
                    _oComando.CommandText = Comando.TipoLivroDelete

                Case Tb_Auxiliares.Tipo_de_Receituario
                    _oComando.CommandText = Comando.TipoReceituarioDelete

                Case Tb_Auxiliares.Tipos_de_Produtos
                    _oComando.CommandText = Comando.TipoProdutoDelete

                Case Tb_Auxiliares.Tipos_de_Clientes
                    _oComando.CommandText = Comando.TipoClienteDelete

                Case Tb_Auxiliares.Tipos_de_Fornecedor
                    _oComando.CommandText = Comando.TipoFabricanteDelete

                ' Tributos deletes are refused before any SQL runs.
                Case Tb_Auxiliares.Tributos
                    MessageBox.Show(Me, "Operação Não Permitida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function

                Case Tb_Auxiliares.Unidade_de_Produto
                    _oComando.CommandText = Comando.UnidadeProdutoDelete

                Case Tb_Auxiliares.Unidades_da_Federacao
                    _oComando.CommandText = Comando.UFDelete

                Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                    _oComando.CommandText = Comando.ViaAplicacaoInjetavelDelete

            End Select

            ' A reference violation raised by the server comes back as an SqlException handled
            ' below.
            blnRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

        Catch ex As SqlException

            ' SQL Server error 547 is a constraint conflict, such as a foreign key still pointing
            ' at the row. It is reported as the record being in use, ExcluirButton is re-enabled,
            ' and False is returned.
            If ex.Number = 547 Then
                MessageBox.Show(Me, "Registro " & DescricaoTextBox.Text & " já Está Sendo Utilizado !", "Erro Sql Deletar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ExcluirButton.Enabled = True
                Exit Function
            Else
                ' Other SQL errors show only the raw message, with no owner or caption.
                MessageBox.Show(ex.Message)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Deletar", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Return blnRetorno

    End Function

    ''' <summary>
    ''' Runs the NCM cleanup only when Classificacao_Fiscal is selected. Any other table returns
    ''' False without touching the database. Unlike the other actions, failures are rethrown wrapped
    ''' with "Erro Limpar", so the caller must handle them.
    ''' </summary>
    Private Function Limpar() As Boolean

        Dim blnRetorno As Boolean
        Dim frm As New FrmShowAlert
        Dim oData As New Data

        Try
            Select Case CInt(TabelaComboBox.SelectedValue)

                Case Tb_Auxiliares.Classificacao_Fiscal
                    ' The alert is shown and refreshed before the blocking SQL call so its message
                    ' is painted while the cleanup runs.
                    frm.Show(Me)
                    frm.lblMSG.Text = "Limpando Ncm!"
                    frm.Refresh()
                    _oComando.CommandText = StringConexao.LimpaNcm

                    blnRetorno = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)

                    If blnRetorno Then
                        ' On success an occurrence is logged. The date is
                        ' drEmpresa("DTA_FATURAMENTO"), converted with CDate and formatted by
                        ' oData.DToS, and it is logged with the store code (passed twice), "A1"
                        ' and the current user.
                        Registra_Ocor("Usuário Efetuou Limpeza de NCM", oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), ProPublicas.sCodLoja, "A1", ProPublicas.sCodLoja, ProPublicas.sUser)
                    End If

            End Select
        Catch ex As Exception
            Throw New Exception("Erro Limpar" & vbNewLine & ex.Message)
        Finally
            ' Finally closes the alert on success and on failure alike, so it never stays open
            ' after the method ends.
            FechaShow(frm)
        End Try

        Return blnRetorno

    End Function

    ''' <summary>
    ''' Returns an ArrayList of KeyValuePair(Of [Enum], String), one pair per value of the enum
    ''' type, sorted by description with String.CompareTo. For example, members described "Zeta" and
    ''' "Alfa" come out as Alfa then Zeta. A Nothing type gives an empty list.
    ''' </summary>
    Private Function Listar_(ByVal tipo As Type) As IList

        Dim lista As New ArrayList
        Dim valores As Array

        If tipo IsNot Nothing Then
            ' GetValues yields the members in underlying-value order. The sort below reorders them
            ' by text.
            valores = [Enum].GetValues(tipo)

            For Each valor As [Enum] In valores
                lista.Add(New KeyValuePair(Of [Enum], String)(valor, ObterDescricao(valor)))
            Next

            Try
                Dim listaOrdenada As List(Of KeyValuePair(Of [Enum], String)) = lista.Cast(Of KeyValuePair(Of [Enum], String)).ToList
                ' The list is cleared before sorting. If the sort throws, the empty Catch leaves
                ' the list empty, or partly refilled, and it is still returned.
                lista.Clear()

                listaOrdenada.Sort(Function(firstPair As KeyValuePair(Of [Enum], String), nextPair As KeyValuePair(Of [Enum], String)) firstPair.Value.CompareTo(nextPair.Value))

                For i As Integer = 0 To listaOrdenada.Count - 1
                    lista.Add(New KeyValuePair(Of [Enum], String)(listaOrdenada(i).Key, listaOrdenada(i).Value))
                Next
            Catch ex As Exception
            End Try
        End If

        Return lista

    End Function

    ''' <summary>
    ''' Returns the text of the first DescriptionAttribute on the enum member, "Nulo" when that
    ''' attribute's Description is Nothing, or the member name when there is no attribute. For
    ''' example, a member Tributos without the attribute yields "Tributos". A value that is not a
    ''' defined member makes GetField return Nothing and throws.
    ''' </summary>
    Public Shared Function ObterDescricao(ByVal valor As [Enum]) As String

        Dim atributos As DescriptionAttribute() = CType(valor.GetType().GetField(valor.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

        Return CStr(If(atributos.Length > 0, If(atributos(0).Description Is Nothing, "Nulo", atributos(0).Description), valor.ToString()))

    End Function

    ''' <summary>
    ''' Returns True when the first iColunas edit fields equal the matching columns of _drPesquisa,
    ''' or when no row is loaded. The fields are checked in the fixed order code, description,
    ''' complement, auxiliary, flag. Indexes past 4 are ignored, and an iColunas of 0 gives False.
    ''' Any exception is swallowed and the value reached so far is returned.
    ''' </summary>
    Private Function VerAlteracao(ByVal iColunas As Integer) As Boolean

        Dim blnRetorno As Boolean

        Try
            blnRetorno = False

            If _drPesquisa Is Nothing Then
                blnRetorno = True
                Return blnRetorno
            End If

            For i As Integer = 0 To iColunas - 1
                Select Case i
                    Case 0
                        ' The code column can only set True. A mismatch here does not return, so
                        ' later columns decide. With iColunas = 1 and a different code the result
                        ' stays False, its initial value.
                        If CodigoTextBox.Text = _drPesquisa(0) Then
                            blnRetorno = True
                        End If

                    Case 1
                        ' Columns 1 to 4 return False on the first mismatch. For example, with
                        ' iColunas = 3 and only the complement different, the result is False.
                        If DescricaoTextBox.Text = _drPesquisa(1).ToString() Then
                            blnRetorno = True
                        Else
                            blnRetorno = False
                            Return blnRetorno
                        End If

                    Case 2
                        If ComplementoMaskedTextBox.Text = _drPesquisa(2).ToString() Then
                            blnRetorno = True
                        Else
                            blnRetorno = False
                            Return blnRetorno
                        End If

                    Case 3
                        If AuxiliarTextBox.Text = _drPesquisa(3).ToString() Then
                            blnRetorno = True
                        Else
                            blnRetorno = False
                            Return blnRetorno
                        End If

                    Case 4
                        If FlagOperacaoTextBox.Text = _drPesquisa(4).ToString() Then
                            blnRetorno = True
                        Else
                            blnRetorno = False
                            Return blnRetorno
                        End If

                End Select
            Next

        Catch ex As Exception
        End Try

        Return blnRetorno

    End Function


End Class
