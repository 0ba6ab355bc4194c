' Holds the field rules and screen states for a form that maintains many small lookup tables, and
' the table chosen in TabelaComboBox drives every decision. The combo is filled at load from the
' Tb_Auxiliares type, and each method reads its selected value with CInt and branches on it.
' HabCampo enables the complement and auxiliary inputs that a table uses, then calls
' VerificaCampos to set the length limits. VerCampos checks required inputs and returns False on
' the first gap, while Selecao writes the listing query into the shared _oComando and the grid
' column count into _iColunas. VerificaLinha asks the database where a product line is used, then
' either blocks removal or returns extra command text through its ByRef argument. Inativar and
' LimpaTela return the screen to its idle and blank-entry states, and every method catches its own
' exceptions and shows them in an error message box.
Option Strict Off
Imports Almevik
Imports TorneRia
Imports Conexao

Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

#Region "Atributos"

#End Region

#Region "Controles"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Verificar Se Campos Estão Preenchidos Corretamente !
    ''' </summary>
    '''
    ''' <returns>True ou False</returns>
    '''
    ''' <remarks>
    ''' OBS 1 - Default Volta True.
    ''' </remarks>
    Private Function VerCampos() As Boolean
        ' Starts from True, and only the branch for the selected table can turn it False. Tables
        ' with no case here, such as Atributo_1 or Gavetas, pass without any check.
        Try
            VerCampos = True

            ' SelectedValue carries the Key bound in CarregaCombo, and CInt turns it into the
            ' integer that the Tb_Auxiliares cases compare against.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    If ComplementoMaskedTextBox.Text = String.Empty Then
                        MessageBox.Show(Me, "Selecione Complemento !", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        AuxiliarTextBox.Focus()
                        ComplementoMaskedTextBox.Select()
                        VerCampos = False
                        ' Exit Try jumps straight to the Return, so each call reports only the
                        ' first missing field and skips the remaining checks.
                        Exit Try
                    Else

                        ' Reached only when the complement is filled, so Acompanhamento needs both
                        ' the complement and the auxiliary text before it passes.
                        If DirectCast(AuxiliarTextBox.Text, String) = String.Empty Then
                            MessageBox.Show(Me, "Informar Grupo de Produtos Relacionados !",
                                            "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            AuxiliarTextBox.Focus()
                            AuxiliarTextBox.Select()
                            VerCampos = False
                            Exit Try
                        End If
                    End If

                Case Tb_Auxiliares.Apresentacao_do_Produto
                    If ComplementoMaskedTextBox.Text = String.Empty Then
                        MessageBox.Show(Me, "Informe Grupo De Produtos Relacionado !", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        AuxiliarTextBox.Focus()
                        AuxiliarTextBox.Select()
                        VerCampos = False
                        Exit Try
                    End If

                Case Tb_Auxiliares.Classificacao_Fiscal
                    ' Classificacao_Fiscal is the only table here that demands a description, so
                    ' every other table lets an empty description through this function.
                    If DescricaoTextBox.Text = String.Empty Then
                        MessageBox.Show(Me, "Informe Descrição !", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        DescricaoTextBox.Focus()
                        DescricaoTextBox.Select()
                        VerCampos = False
                        Exit Try
                    End If

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    ' The complement is mandatory for Ocorrencias_de_Estoque. The flag and
                    ' auxiliary inputs that HabCampo also enables for this table are not checked
                    ' here.
                    If ComplementoMaskedTextBox.Text = String.Empty Then
                        MessageBox.Show(Me, "Informe Tipo de Operação !", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ComplementoMaskedTextBox.Focus()
                        ComplementoMaskedTextBox.Select()
                        VerCampos = False
                        Exit Try
                    End If

                Case Tb_Auxiliares.Linhas_de_Produto
                    ' The limiter is optional: an empty box passes, and a filled one must be zero
                    ' or more. For example, -1 fails, while 0 and 5 pass.
                    If AuxiliarTextBox.Text <> String.Empty Then

                        ' CDbl throws on text that is not a number. The Catch below then reports
                        ' the error, and because VerCampos is still True at that point, the
                        ' function returns True.
                        If CDbl(AuxiliarTextBox.Text) < 0 Then
                            MessageBox.Show(Me, "Limitador Inválido !", "Atenção",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)

                            AuxiliarTextBox.Focus()
                            AuxiliarTextBox.Select()
                            VerCampos = False
                            Exit Try
                        End If
                    End If

            End Select

        Catch ex As Exception

            ' Errors are shown but do not force False, so the caller receives whatever VerCampos
            ' held when the exception occurred.
            MessageBox.Show(Me, ex.Message, "Erro VerCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return VerCampos
    End Function

    ''' <summary>
    ''' Verifica Tamanho Máximo Permitido para Código e Descrição !
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Se algum Campo Não Tiver o Limitador, Setá como Zero.
    ''' </remarks>
    Private Sub VerificaCampos()
        Try
            ' Every limiter is zeroed first so values from the previously selected table never
            ' carry over. Tables that fall into Case Else keep these zeros.
            _iColunas = 0 : _iCod = 0 : _iDsc = 0 : _iCompl = 0 : _iAux = 0

            ' Each case sets, for one table, the column count and the maximum lengths of code,
            ' description, complement and auxiliary. For example, Linhas_de_Produto allows a
            ' 2-character code, a 40-character description, a 1-character complement and a
            ' 5-character auxiliary limiter.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    _iColunas = 4 : _iCod = 3 : _iDsc = 30 : _iCompl = 1 : _iAux = 2

                Case Tb_Auxiliares.Apresentacao_do_Produto
                    _iColunas = 3 : _iCod = 3 : _iDsc = 30 : _iCompl = 2

                Case Tb_Auxiliares.Arquivo_Magnetico
                    _iColunas = 3 : _iCod = 2 : _iDsc = 20 : _iCompl = 1

                Case Tb_Auxiliares.Atributo_1, Tb_Auxiliares.Atributo_2
                    ' Two-column tables set only code and description, so their complement and
                    ' auxiliary limits stay at the zero from the reset above.
                    _iColunas = 2 : _iCod = 5 : _iDsc = 30

                Case Tb_Auxiliares.Classificacao_Fiscal, Tb_Auxiliares.Grupo_de_Produtos,
                   Tb_Auxiliares.Tipo_de_Livro, Tb_Auxiliares.Tipo_de_Receituario, Tb_Auxiliares.Tipos_de_Produtos,
                   Tb_Auxiliares.Unidade_de_Produto, Tb_Auxiliares.Via_Aplicacao_Injetaveis

                    _iColunas = 2 : _iCod = 2 : _iDsc = 20

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    _iColunas = 4 : _iCod = 5 : _iDsc = 50 : _iCompl = 1 : _iAux = 1

                Case Tb_Auxiliares.Consulta_de_Cheque
                    _iColunas = 3 : _iCod = 3 : _iDsc = 30 : _iCompl = 1

                Case Tb_Auxiliares.ECommerce
                    _iColunas = 3 : _iCod = 1 : _iDsc = 30 : _iCompl = 1

                Case Tb_Auxiliares.Endereços_de_Produtos
                    _iColunas = 2 : _iCod = 10 : _iDsc = 20

                Case Tb_Auxiliares.Gavetas
                    _iColunas = 2 : _iCod = 1 : _iDsc = 30

                Case Tb_Auxiliares.Gerenciador_NFe
                    ' Gerenciador_NFe and Gerenciador_TEF get identical limits: a 1-character code
                    ' and complement and 30 characters each for description and auxiliary.
                    _iColunas = 4 : _iCod = 1 : _iDsc = 30 : _iCompl = 1 : _iAux = 30

                Case Tb_Auxiliares.Gerenciador_TEF
                    _iColunas = 4 : _iCod = 1 : _iDsc = 30 : _iCompl = 1 : _iAux = 30

                Case Tb_Auxiliares.Grupos_de_Comissao
                    _iColunas = 2 : _iCod = 2 : _iDsc = 50

                Case Tb_Auxiliares.Grupo_de_Clientes, Tb_Auxiliares.Setor_de_Clientes
                    _iColunas = 2 : _iCod = 2 : _iDsc = 40

                Case Tb_Auxiliares.ICMS_Relacionado, Tb_Auxiliares.ICMS_Relacionado
                    _iColunas = 3 : _iCod = 10 : _iDsc = 30 : _iCompl = 5 : _iAux = 5

                Case Tb_Auxiliares.ICMS_Relacionado
                    _iColunas = 3 : _iCod = 5 : _iDsc = 5 : _iCompl = 2

                Case Tb_Auxiliares.Impressoras_de_Cheques, Tb_Auxiliares.Impressoras_Fiscais, Tb_Auxiliares.Balancas
                    ' Both printer types and Balancas share one row of limits, with a 20-character
                    ' auxiliary field.
                    _iColunas = 4 : _iCod = 1 : _iDsc = 30 : _iCompl = 1 : _iAux = 20

                Case Tb_Auxiliares.Linhas_de_Produto
                    _iColunas = 4 : _iCod = 2 : _iDsc = 40 : _iCompl = 1 : _iAux = 5

                Case Tb_Auxiliares.Milhagem_Premios
                    _iColunas = 3 : _iCod = 3 : _iDsc = 30 : _iCompl = 11

                Case Tb_Auxiliares.Motivo_do_Estorno
                    _iColunas = 2 : _iCod = 3 : _iDsc = 20

                Case Tb_Auxiliares.MVA
                    _iColunas = 4 : _iCod = 7 : _iDsc = 50 : _iCompl = 5 : _iAux = 5

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    _iColunas = 5 : _iCod = 10 : _iDsc = 50 : _iCompl = 1 : _iAux = 1

                Case Tb_Auxiliares.PBM
                    _iColunas = 3 : _iCod = 1 : _iDsc = 30 : _iCompl = 1

                Case Tb_Auxiliares.Situacao_Tributaria
                    _iColunas = 2 : _iCod = 10 : _iDsc = 20

                Case Tb_Auxiliares.Tipo_de_Documento
                    _iColunas = 2 : _iCod = 5 : _iDsc = 25

                Case Tb_Auxiliares.Tipos_de_Clientes
                    _iColunas = 2 : _iCod = 3 : _iDsc = 40

                Case Tb_Auxiliares.Tipos_de_Fornecedor
                    _iColunas = 2 : _iCod = 1 : _iDsc = 40

                Case Tb_Auxiliares.Tributos
                    _iColunas = 2 : _iCod = 1 : _iDsc = 20

                Case Tb_Auxiliares.Unidades_da_Federacao
                    _iColunas = 2 : _iCod = 2 : _iDsc = 50

                Case Else

                    'Se Ainda Não Estão Configurados Setam 0 (Zero) nos Limitadores.

            End Select

            ' The limits take effect only here, on the input controls. For a TextBox, a MaxLength
            ' of 0 means no length cap, so a table left in Case Else accepts code and description
            ' text of any length rather than none.
            CodigoTextBox.MaxLength = _iCod : DescricaoTextBox.MaxLength = _iDsc

            ComplementoMaskedTextBox.MaxLength = _iCompl
            AuxiliarTextBox.MaxLength = _iAux
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether the current product line is referenced elsewhere by reading the
    ''' LinhaProdutoUti query into several result tables. It returns False with sLinha untouched
    ''' when a reference blocks removal or no table has rows, and it returns False with sLinha
    ''' cleared when the user declines. It returns True with text from LinhaBloqDelete or
    ''' LinhaPadraoDelete in sLinha when removal goes ahead, and it returns True untouched when the
    ''' read fails or yields no tables.
    ''' </summary>
    Private Function VerificaLinha(ByRef sLinha As String) As Boolean
        Dim dsVerex As New DataSet
        Try
            VerificaLinha = True

            _oComando.CommandText = LinhaProdutoUti()
            ' GenericReadSql fills one DataTable per result set. The loop below treats table index
            ' i as the kind of use, so the result sets must arrive in this fixed order.
            If _oAdo.GenericReadSql(dsVerex, _oComando, "TB_LINHA") AndAlso dsVerex.Tables.Count > 0 Then
                ' From here the default flips to False, and only cases 4 and 5 can set True again.
                ' A line with no rows in any table therefore also ends as False.
                VerificaLinha = False

                ' Tables are checked in index order, and the first one with rows decides the
                ' outcome through Exit Try. A use found in table 0 is reported even when later
                ' tables also have rows.
                For i As Integer = 0 To dsVerex.Tables.Count - 1
                    Select Case i
                        Case 0
                            If dsVerex.Tables(0).Rows.Count > 0 Then
                                MessageBox.Show(Me, "Linha Utilizada no Desconto de Fornecedor !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                        Case 1
                            If dsVerex.Tables(1).Rows.Count > 0 Then
                                MessageBox.Show(Me, "Linha Utilizada no Cadastro de Produto !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                        Case 2
                            If dsVerex.Tables(2).Rows.Count > 0 Then
                                MessageBox.Show(Me, "Linha Utilizada no Grupo de Comissão !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                        Case 3
                            If dsVerex.Tables(3).Rows.Count > 0 Then
                                MessageBox.Show(Me, "Linha Utilizada em Promoção por Linha !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                        Case 4
                            If dsVerex.Tables(4).Rows.Count > 0 Then
                                ' A row in table 4 matters only when its status is "A". With any
                                ' other status, the loop moves on to table 5 without asking.
                                If dsVerex.Tables(4).Rows(0)("STS_LINHA_BLOQUEADA").ToString = "A" Then

                                    If MessageBox.Show(Me, "Linha Utilizada no Bloqueio de Linha, Confirma Eliminação ?",
                                                       "Atenção", MessageBoxButtons.YesNo,
                                                       MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then

                                        ' Declining clears sLinha and leaves the function False,
                                        ' so the caller gets neither removal text nor permission.
                                        sLinha = String.Empty
                                        Exit Try
                                    Else
                                        ' This is an assignment, not an append, so anything the
                                        ' caller passed in sLinha is replaced by the block-removal
                                        ' text.
                                        sLinha = LinhaBloqDelete()
                                        VerificaLinha = True
                                        Exit Try
                                    End If
                                End If
                            End If
                        Case 5
                            If dsVerex.Tables(5).Rows.Count > 0 Then

                                ' The confirmation is asked only when the first row has status
                                ' "A". With any other status, the pattern rows are queued for
                                ' removal without a prompt.
                                If dsVerex.Tables(5).Rows(0).Item("FLAG_STATUS").ToString = "A" Then
                                    If MessageBox.Show(Me, "Linha Utilizada no Padrão de Seleção, Confirma Eliminação?",
                                                   "Atenção", MessageBoxButtons.YesNo,
                                                   MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then

                                        sLinha = String.Empty
                                        Exit Try
                                    End If

                                End If

                                ' One LinhaPadraoDelete text is appended per pattern row, keyed by
                                ' COD_SELECAO. For example, three rows add three pieces after
                                ' whatever sLinha already held.
                                For iNotulo = 0 To dsVerex.Tables(5).Rows.Count - 1

                                    sLinha &= LinhaPadraoDelete(dsVerex.Tables(5).Rows(iNotulo).Item("COD_SELECAO").ToString)
                                Next

                                VerificaLinha = True
                                Exit Try
                            End If
                        Case 6
                            If dsVerex.Tables(6).Rows.Count > 0 Then
                                ' Table 6 blocks removal outright with only a notice, like tables
                                ' 0 to 3.
                                MessageBox.Show(Me, "Linha Utilizada em Linha Produtos Bloqueados !",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Try
                            End If
                    End Select
                Next
            End If

        Catch ex As Exception
            ' On any error the caller gets False and an empty sLinha, so no partial removal text
            ' survives.
            VerificaLinha = False
            sLinha = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro VerificaLinha", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub CarregaCombo()
        Try
            ' Binds the combo to the list that Listar_ returns for the Tb_Auxiliares type. With
            ' Value as DisplayMember and Key as ValueMember, the user sees the text, and
            ' SelectedValue yields the key that every Select Case in this class converts with
            ' CInt.
            TabelaComboBox.DataSource = Listar_(GetType(Tb_Auxiliares))
            TabelaComboBox.DisplayMember = "Value"
            TabelaComboBox.ValueMember = "Key"

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only prepares the listing: it writes the selected table's query into the shared
    ''' _oComando.CommandText and the grid column count into _iColunas, and it runs nothing itself.
    ''' A table value with no case leaves both as they were.
    ''' </summary>
    Public Sub Selecao()
        Try

            'Colunas         - Números de Colunas a Serem Apresentadas.
            'Complemento     - Shop ou Tipo_Fiscal.
            'Complemento2    - Descrição do Complemento.
            'Auxiliar       - Coluna Adicional. 
            'Linha          - Linha de Produto.

            If ParametrosCadastra() = False Then Exit Sub

            ' Reached only when ParametrosCadastra returns True. Otherwise the command text keeps
            ' its previous value. Column counts are set here separately from VerificaCampos, so
            ' both places must be kept in step when a table's columns change.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento
                    _oComando.CommandText = StringConexao.SelectAcomp
                    _iColunas = 4

                Case Tb_Auxiliares.Apresentacao_do_Produto
                    _oComando.CommandText = StringConexao.SelectApresentacao
                    _iColunas = 3

                Case Tb_Auxiliares.Arquivo_Magnetico
                    _oComando.CommandText = StringConexao.SelectArquivoMagnetico
                    _iColunas = 3

                Case Tb_Auxiliares.Atributo_1
                    _oComando.CommandText = StringConexao.SelectAtributo1
                    _iColunas = 2

                Case Tb_Auxiliares.Atributo_2
                    _oComando.CommandText = StringConexao.SelectAtributo2
                    _iColunas = 2

                Case Tb_Auxiliares.Balancas

                    _oComando.CommandText = StringConexao.SelectBalanca
                    _iColunas = 4

                Case Tb_Auxiliares.Classificacao_Fiscal
                    _oComando.CommandText = SelectClassificacaoFiscal()
                    _iColunas = 2

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP
                    _oComando.CommandText = StringConexao.SelectCfop()
                    _iColunas = 4

                Case Tb_Auxiliares.Consulta_de_Cheque
                    _oComando.CommandText = StringConexao.SelectConsultaCheque()
                    _iColunas = 3

                Case Tb_Auxiliares.ECommerce

                    _oComando.CommandText = SelecteCommerce()
                    _iColunas = 3


                Case Tb_Auxiliares.Endereços_de_Produtos
                    _oComando.CommandText = StringConexao.SelectEndpr
                    _iColunas = 2

                Case Tb_Auxiliares.Gavetas
                    _oComando.CommandText = StringConexao.SelectGavetas
                    _iColunas = 2

                Case Tb_Auxiliares.Gerenciador_NFe
                    ' These two managers build their query through parameterised builders, passing
                    ' "T;" and an empty string, rather than through a fixed StringConexao
                    ' property.
                    _oComando.CommandText = StringConexao.SelectGerenciadorNFe("T;")
                    _iColunas = 4
                Case Tb_Auxiliares.Gerenciador_TEF
                    _oComando.CommandText = GerenciadorTEFLoja("")
                    _iColunas = 4
                Case Tb_Auxiliares.Grupo_de_Clientes
                    _oComando.CommandText = StringConexao.SelectGrupoCliente
                    _iColunas = 2

                Case Tb_Auxiliares.Grupos_de_Comissao
                    _oComando.CommandText = StringConexao.SelectGrupoComissao
                    _iColunas = 2

                Case Tb_Auxiliares.Grupo_de_Produtos

                    _oComando.CommandText = StringConexao.SelectUncp

                Case Tb_Auxiliares.ICMS_Relacionado, Tb_Auxiliares.ICMS_Relacionado
                    _oComando.CommandText = IcmsSelect()
                    _iColunas = 3

                Case Tb_Auxiliares.ICMS_Relacionado
                    _oComando.CommandText = IcmsRelacionado(String.Empty, String.Empty)
                    _iColunas = 4
                Case Tb_Auxiliares.Impressoras_de_Cheques
                    _oComando.CommandText = StringConexao.SelectImpressorasCheque
                    _iColunas = 4
                Case Tb_Auxiliares.Impressoras_Fiscais
                    _oComando.CommandText = StringConexao.SelectImpressorasFiscal
                    _iColunas = 4
                Case Tb_Auxiliares.Linhas_de_Produto
                    _oComando.CommandText = SelectLinha()
                    _iColunas = 4

                Case Tb_Auxiliares.Milhagem_Premios
                    _oComando.CommandText = StringConexao.SelectMilhagemPremio
                    _iColunas = 3

                Case Tb_Auxiliares.Motivo_do_Estorno
                    _oComando.CommandText = StringConexao.SelectMotivoEstorno
                    _iColunas = 2

                Case Tb_Auxiliares.MVA
                    _oComando.CommandText = StringConexao.SelectMVA
                    _iColunas = 4

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    _oComando.CommandText = StringConexao.SelectOcorrenciaEstoque
                    _iColunas = 5

                Case Tb_Auxiliares.PBM
                    _oComando.CommandText = SelectPBM()
                    _iColunas = 3

                Case Tb_Auxiliares.Setor_de_Clientes
                    _oComando.CommandText = StringConexao.SelectSetorClientes
                    _iColunas = 2

                Case Tb_Auxiliares.Situacao_Tributaria
                    _oComando.CommandText = StringConexao.SelectSitTrib
                    _iColunas = 2

                Case Tb_Auxiliares.Tipos_de_Clientes
                    _oComando.CommandText = StringConexao.SelectTipoCliente
                    _iColunas = 2

                Case Tb_Auxiliares.Tipo_de_Documento
                    _oComando.CommandText = StringConexao.SelectTipoDocumento
                    _iColunas = 2

                Case Tb_Auxiliares.Tipos_de_Fornecedor
                    _oComando.CommandText = StringConexao.SelectTipoFornecedor
                    _iColunas = 2

                Case Tb_Auxiliares.Tipo_de_Livro
                    _oComando.CommandText = StringConexao.SelectTipoLivro
                    _iColunas = 2

                Case Tb_Auxiliares.Tipo_de_Receituario
                    _oComando.CommandText = StringConexao.SelectTipoReceituario
                    _iColunas = 2
                Case Tb_Auxiliares.Tipos_de_Produtos
                    _oComando.CommandText = StringConexao.SelectIdprdsp
                    _iColunas = 2
                Case Tb_Auxiliares.Tributos
                    _oComando.CommandText = StringConexao.SelectTrib
                    _iColunas = 2

                Case Tb_Auxiliares.Unidade_de_Produto
                    _oComando.CommandText = StringConexao.SelectUnidade
                    _iColunas = 2

                Case Tb_Auxiliares.Unidades_da_Federacao
                    _oComando.CommandText = StringConexao.SelectUf
                    _iColunas = 2

                Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                    _oComando.CommandText = StringConexao.SelectViaAplicacao
                    _iColunas = 2

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Retorna", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "Eventos"

    Private Sub FormTab001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try
            ' The shared command needs its connection before any read. The company list is then
            ' loaded into _dtLojas through that same command.
            _oComando.Connection = GenericCommand.GenericConnection

            _oComando.CommandText = StringConexao.CodEmpresas(False)
            _oAdo.GenericReadSql(_dtLojas, _oComando, "Empresas")

            ' The combo is filled only after the connection is ready, and focus then goes to it,
            ' since choosing a table is the user's first step.
            CarregaCombo()

            TabelaComboBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTab001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Habilitação dos Campos de Acordo com Novo 
    ''' </summary>
    '''
    ''' <remarks>
    ''' OBSERVAÇÃO 1 - Se F4Button.Enabled = True (Alteração) Não Abilita Combo Tabela
    '''                e Codigo Porque Não Pode Ser Alterado.
    ''' </remarks>
    Private Sub HabCampo()

        Try
            ' F4Button.Enabled doubles as the edit-mode flag, so HabCampo must run after F4Button
            ' has been set for the current mode.
            CodigoTextBox.Enabled = Not F4Button.Enabled   'Obs 1
            DescricaoTextBox.Enabled = True

            ' The operation flag and its two labels are hidden on every call and are shown again
            ' only for Ocorrencias_de_Estoque.
            FlagOperacaoTextBox.Visible = False
            TipoLabel.Visible = False
            Tipo2Label.Visible = False

            ' Each case decides which of the complement and auxiliary inputs the table uses. A
            ' table value with no case keeps whatever enabled state those inputs already had.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento, Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP,
                     Tb_Auxiliares.Gerenciador_TEF, Tb_Auxiliares.Impressoras_de_Cheques, Tb_Auxiliares.Impressoras_Fiscais,
                     Tb_Auxiliares.Linhas_de_Produto, Tb_Auxiliares.MVA, Tb_Auxiliares.Gerenciador_NFe

                    ComplementoMaskedTextBox.Enabled = True
                    AuxiliarTextBox.Enabled = True

                Case Tb_Auxiliares.Balancas
                    ComplementoMaskedTextBox.Enabled = True
                    AuxiliarTextBox.Enabled = True
                Case Tb_Auxiliares.Atributo_1, Tb_Auxiliares.Atributo_2, Tb_Auxiliares.Classificacao_Fiscal,
                     Tb_Auxiliares.Endereços_de_Produtos, Tb_Auxiliares.Gavetas, Tb_Auxiliares.Grupo_de_Clientes,
                     Tb_Auxiliares.Grupo_de_Produtos, Tb_Auxiliares.Grupos_de_Comissao, Tb_Auxiliares.Motivo_do_Estorno, Tb_Auxiliares.Setor_de_Clientes,
                     Tb_Auxiliares.Situacao_Tributaria, Tb_Auxiliares.Tipo_de_Documento, Tb_Auxiliares.Tipo_de_Livro,
                     Tb_Auxiliares.Tipos_de_Produtos, Tb_Auxiliares.Tipos_de_Clientes, Tb_Auxiliares.Tipos_de_Fornecedor,
                     Tb_Auxiliares.Unidade_de_Produto, Tb_Auxiliares.Unidades_da_Federacao, Tb_Auxiliares.Via_Aplicacao_Injetaveis

                    ComplementoMaskedTextBox.Enabled = False
                    AuxiliarTextBox.Enabled = False

                Case Tb_Auxiliares.Apresentacao_do_Produto, Tb_Auxiliares.Arquivo_Magnetico, Tb_Auxiliares.Consulta_de_Cheque,
                     Tb_Auxiliares.ICMS_Relacionado, Tb_Auxiliares.Milhagem_Premios, Tb_Auxiliares.PBM,
                     Tb_Auxiliares.ECommerce

                    ComplementoMaskedTextBox.Enabled = True
                    AuxiliarTextBox.Enabled = False

                Case Tb_Auxiliares.Tributos
                    ComplementoMaskedTextBox.Enabled = False
                    AuxiliarTextBox.Enabled = False

                    ' Tributos switches F4Button off, and the lines after the Select copy
                    ' F4Button.Enabled. As a result, Procurar, Excluir and Cancelar also go off
                    ' for this table.
                    ExcluirButton.Enabled = False
                    F4Button.Enabled = False

                Case Tb_Auxiliares.Ocorrencias_de_Estoque
                    ' The occurrence type in the complement can be chosen on a new record but not
                    ' changed while editing, following the same F4 rule as the code.
                    ComplementoMaskedTextBox.Enabled = Not F4Button.Enabled
                    AuxiliarTextBox.Enabled = True
                    FlagOperacaoTextBox.Enabled = True

                    FlagOperacaoTextBox.Visible = True
                    TipoLabel.Visible = True
                    Tipo2Label.Visible = True

                Case Tb_Auxiliares.ICMS_Relacionado, Tb_Auxiliares.ICMS_Relacionado
                    ComplementoMaskedTextBox.Enabled = True
                    AuxiliarTextBox.Enabled = False

            End Select

            ' These buttons follow F4Button, so they are available only in edit mode. On a new
            ' record, only Confirmar, Sair and, for CFOP, F7 stay usable.
            ProcurarButton.Enabled = F4Button.Enabled
            F4Button.Enabled = F4Button.Enabled
            ExcluirButton.Enabled = F4Button.Enabled
            CancelarButton.Enabled = F4Button.Enabled

            ConfirmarButton.Enabled = True
            SairButton.Enabled = True

            F9Button.Enabled = False

            ' With Option Strict Off, SelectedValue is compared late-bound with the enum member,
            ' so F7 is enabled only for the CFOP table.
            F7Button.Enabled = (TabelaComboBox.SelectedValue = Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP)

            ' Labels and length limits are refreshed last, once the table's inputs are known.
            ' VerificaCampos also resets _iColunas and all MaxLength values for the selected
            ' table.
            PreencheLabel()
            VerificaCampos()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro HabCampo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Inativar()
        Try
            ' Returns the form to its idle state: entry fields and their labels are cleared, and
            ' editing controls are disabled. Of the buttons this method touches, F9 is the only
            ' one left enabled.
            Auxiliar2Label.Text = String.Empty
            AuxiliarTextBox.Text = String.Empty
            CodigoTextBox.Text = String.Empty
            Complemento2Label.Text = String.Empty
            ComplementoMaskedTextBox.Text = String.Empty
            DescricaoTextBox.Text = String.Empty
            RelacaoComplementoLabel.Text = String.Empty

            AuxiliarTextBox.Enabled = False
            CancelarButton.Enabled = False
            CodigoTextBox.Enabled = False
            ComplementoMaskedTextBox.Enabled = False

            ConfirmarButton.Enabled = False

            DescricaoTextBox.Enabled = False
            ExcluirButton.Enabled = False
            ' With F4Button off, the next HabCampo call treats the record as new. It unlocks the
            ' code and disables Procurar, Excluir and Cancelar.
            F4Button.Enabled = False

            ProcurarButton.Enabled = False
            SairButton.Enabled = False

            F7Button.Enabled = False

            TipoLabel.Visible = False
            ' Hiding the flag box and its labels matches the default that HabCampo applies, so
            ' they reappear only for stock occurrences.
            FlagOperacaoTextBox.Visible = False
            Tipo2Label.Visible = False

            F9Button.Enabled = True

            TabelaComboBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inivar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LimpaTela()

        Try
            ' Dropping _drPesquisa forgets the record found by the last search, and the code box
            ' is unlocked so a new code can be typed. Buttons, labels and the table choice are
            ' left as they are.
            _drPesquisa = Nothing
            CodigoTextBox.Enabled = True

            CodigoTextBox.Text = String.Empty : DescricaoTextBox.Text = String.Empty
            ComplementoMaskedTextBox.Text = String.Empty : AuxiliarTextBox.Text = String.Empty
            FlagOperacaoTextBox.Text = String.Empty

            CodigoTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

End Class
