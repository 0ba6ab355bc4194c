Imports Conexao.ADOSeven
Imports Auxiliares

Public Class PesquisaForm
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Public _drPesquisa As DataRow
    Public _dtPesquisa As New DataTable
    Public _iTipo As Integer = -1

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PesquisaForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim iTipo As Tb_Auxiliares = CType(_iTipo, Tb_Auxiliares)

        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            lblPesquisa.Text = ObterDescricao(iTipo)

            Select Case _iTipo
                Case Tb_Auxiliares.DCB_ID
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

    Sub ProcuraTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PesquisaTextBox.KeyDown
        Dim oForm As New FormBrowser

        Try
            _drPesquisa = Nothing
            oForm = New FormBrowser

            Select Case e.KeyCode
                Case Keys.Enter

                    Select Case _iTipo
                        Case Tb_Auxiliares.Atributo1_ID
                            _oComando.CommandText = Comando.Atributo1(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Atributo2_ID
                            _oComando.CommandText = Comando.Atributo2(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Balanca_ID
                            _oComando.CommandText = Comando.Balanca(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Classificacao_ID
                            _oComando.CommandText = Almevik.StringConexao.Classificacao("", PesquisaTextBox.Text.Trim, "", Almevik.ProPublicas.sCodLoja)

                        Case Tb_Auxiliares.CFOP_ID
                            _oComando.CommandText = Comando.CFOP(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Enderecamento_ID
                            _oComando.CommandText = Comando.EnderecoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.GrupoCliente_ID
                            _oComando.CommandText = Comando.GrupoCliente(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.GrupoProduto_ID
                            _oComando.CommandText = Comando.GrupoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.ICMS_Entrada_ID
                            _oComando.CommandText = Comando.ICMSEntradaSaida(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@FLAGINTERESTADUAL", "E")
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ICMS_Saida_ID
                            _oComando.CommandText = Comando.ICMSEntradaSaida(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@FLAGINTERESTADUAL", "S")
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.IcmsRelacionado_ID
                            _oComando.CommandText = Comando.IcmsRelacionado(PesquisaTextBox.Text.Trim, String.Empty)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.LinhaProduto_ID
                            _oComando.CommandText = Comando.LinhaProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.OcorrenciaEstoque_ID
                            _oComando.CommandText = Comando.OcorrenciaEstoque(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.SetorCliente_ID
                            _oComando.CommandText = Comando.SetorClientes(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.SituacaoTributaria_ID
                            _oComando.CommandText = Comando.SituacaoTributaria(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.TipoDocumento_ID
                            _oComando.CommandText = Comando.TipoDocumento(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.TipoProduto_ID
                            _oComando.CommandText = Comando.TipoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.TipoCliente_ID
                            _oComando.CommandText = Comando.TipoCliente(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.TipoFornecedor_ID
                            _oComando.CommandText = Comando.TipoFornecedor(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Tributos_ID
                            _oComando.CommandText = Comando.Tributos(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.UnidadeProduto_ID
                            _oComando.CommandText = Comando.UnidadeProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.UnidadesFederecao_ID
                            _oComando.CommandText = Comando.UnidadesFederecao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.AcomProduto_ID
                            _oComando.CommandText = Comando.AcompProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.ApresentacaoProduto_ID
                            _oComando.CommandText = Comando.ApresentacaoProduto(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.ArquivoMagneticoLoja_ID
                            _oComando.CommandText = Comando.ArquivoMagneticoLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ConsultaChequeLoja_ID
                            _oComando.CommandText = Comando.ConsultaChequeLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ECommerceLoja_ID
                            _oComando.CommandText = Comando.eCommerceLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.Gavetas_ID
                            _oComando.CommandText = Comando.Gavetas(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.GerenciadorNFeLoja_ID
                            _oComando.CommandText = Comando.GerenciadorNFeLoja(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.GerenciadorTEFLoja_ID
                            _oComando.CommandText = Comando.GerenciadorTEFLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.GrupoComissao_ID
                            _oComando.CommandText = Comando.GrupoComissao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.ImpressorasChequeLoja_ID
                            _oComando.CommandText = Comando.ImpressorasChequeLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.ImpressorasFiscalLoja_ID
                            _oComando.CommandText = Comando.ImpressorasFiscalLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.MilhagemPremio_ID
                            _oComando.CommandText = Comando.MilhagemPremio(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.PBMLoja_ID
                            _oComando.CommandText = Comando.PBMLoja(PesquisaTextBox.Text.Trim)
                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Publicas.drEmpresa.Item("COD_LOJA"))
                            End With

                        Case Tb_Auxiliares.TipoLivro_ID
                            _oComando.CommandText = Comando.TipoLivro(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.Via_Aplicacao_ID
                            _oComando.CommandText = Comando.ViaAplicacao(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.MotivoEstorno_ID
                            _oComando.CommandText = Comando.MotivoEstorno(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.TipoReceituario_ID
                            _oComando.CommandText = Comando.TipoReceituario(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.MVA_ID
                            _oComando.CommandText = Comando.MVA(PesquisaTextBox.Text.Trim)

                        Case Tb_Auxiliares.DCB_ID

                            If AtivoRadioButton.Checked = True Then
                                oForm.sStatus = "A"
                            ElseIf InativoRadioButton.Checked = True Then
                                oForm.sStatus = "I"
                            End If

                            oForm.sPesquisa = PesquisaTextBox.Text.Trim
                            oForm.iTipo = _iTipo
                            oForm.ShowDialog()
                            _drPesquisa = oForm.drPesquisa

                            If _drPesquisa IsNot Nothing Then
                                sair()
                            Else
                                PesquisaTextBox.Text = String.Empty
                                PesquisaTextBox.Select()
                            End If

                    End Select

                    If _oComando.CommandText <> String.Empty Then

                        _dtPesquisa = New DataTable

                        If _oAdo.GenericReadSql(_dtPesquisa, _oComando, "TB_PESQUISA", Nothing, True) AndAlso _dtPesquisa.Rows.Count > 0 Then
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
                            MessageBox.Show(Me, lblPesquisa.Text & " Não Localizado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                    End If

                Case Keys.F9
                    sair()

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProcuraTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PesquisaTextBox_TextChanged(sender As Object, e As EventArgs) Handles PesquisaTextBox.TextChanged

    End Sub
End Class
