Imports Almevik
Imports FormTab001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P054

    ''' <summary>
    ''' The products' fiscal data as FormProduto's Dados Fiscais opens it (FormFiscal001, ShowDialog):
    ''' the fiscal operations of a classification (NCM), saved into the stand-in's TB_OPERACAO_FISCAL
    ''' on a store of its own.
    ''' </summary>
    Public Class FiscalTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn
        Private ReadOnly sLoja As String = "F" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Private ReadOnly sClasse As String = "NCM TESTE " & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
        Private sCodClasse As String

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Opens the screen on a classification of its own, with no operation yet or (bVenda) with its sale
        ''' operation (CPF buyer inside the state, taxed 18% under CFOP 5102, reduced 10% and 5% ST), plays aPassos and checks the database.
        ''' </summary>
        Private Sub Abrir(ByVal bVenda As Boolean, ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa), Optional ByVal sProduto As String = "")
            Using oPrograma As New Programa(oBanco, sLoja)
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                oPrograma.Executar(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", sLoja)
                sCodClasse = CStr(oPrograma.Executar(StringConexao.CodClassfis()).Rows(0)("Codigo"))
                oPrograma.Executar("INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO) VALUES (@COD, @DSC, GETDATE())", "@COD", sCodClasse, "@DSC", sClasse)
                If bVenda Then
                    oPrograma.Executar("INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, PER_TRIBUTACAO, COD_SITUACAO, PER_SITUACAO, PER_REDUCAO, PER_REDUCAOST, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO, " &
                                       "COD_LOJA, VLR_IPI, DSC_OPERACAO, FLG_DEFAULT, FLG_PRINCIPAL, PER_DESONERADO, FLG_DESONERADO, DTA_ULT_ALTERACAO) " &
                                       "SELECT @COD, IDE_CFOP, 'T', 18, '000', 0, 10, 5, 'V', 'S', 'N', 'D', @LOJA, 0, 'VENDA CONSUMIDOR', 'N', 'N', 0, '0', GETDATE() FROM TB_CFOP WHERE COD_CFOP = '5102'",
                                       "@COD", sCodClasse, "@LOJA", sLoja)
                End If
                Try
                    Using oForm As New FormFiscal001 With {._bAdmin = False, ._bTotal = False, ._sCodProd = sProduto}
                        Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                    End Using
                    verificar(oPrograma)
                Finally
                    oPrograma.Executar("DELETE FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = @COD", "@LOJA", sLoja, "@COD", sCodClasse)
                End Try
            End Using
        End Sub

        ''' <summary>The classification typed and Enter: with no operation, the screen opens a new one (F4).</summary>
        Private Function Classe() As Roteiro.Passo
            Return New Roteiro.Passo With {
                .Quando = Function(f) TypeOf f Is FormFiscal001 AndAlso Roteiro.Controle(Of ComboBox)(f, "TipoComboBox").Items.Count > 0,
                .Faz = Sub(f)
                           Dim oClasse As TextBox = Roteiro.Controle(Of TextBox)(f, "ClassificacaotextBox")
                           oClasse.Text = sClasse
                           Roteiro.Tecla(oClasse, Keys.Enter)
                       End Sub}
        End Function

        ''' <summary>A step on the screen once a new operation is open for entry.</summary>
        Private Shared Function Nova(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormFiscal001 AndAlso Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Enabled, .Faz = acao}
        End Function

        Private Shared Sub Escolher(ByVal oForm As Form, ByVal sCombo As String, ByVal sItem As String)
            Dim oCombo As ComboBox = Roteiro.Controle(Of ComboBox)(oForm, sCombo)
            oCombo.SelectedIndex = oCombo.Items.Cast(Of Object).ToList.FindIndex(Function(o) CStr(o).StartsWith(sItem))
            Assert.True(oCombo.SelectedIndex >= 0, sItem)
        End Sub

        ''' <summary>The sale operation of the classification: CPF buyer inside the state, taxed 18% under CFOP 5102.</summary>
        Private Shared Sub PreencherVenda(ByVal f As Form)
            Escolher(f, "TipoComboBox", "VENDA")
            Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Text = "VENDA CONSUMIDOR"
            Roteiro.Controle(Of RadioButton)(f, "CpfradioButton").Checked = True
            Roteiro.Controle(Of RadioButton)(f, "DentroradioButton").Checked = True
            Roteiro.Controle(Of RadioButton)(f, "SaidaradioButton").Checked = True
            Escolher(f, "SituacaocomboBox", "000")
            Escolher(f, "TributacaocomboBox", "TRIBUTADO")
            Roteiro.Controle(Of TextBox)(f, "TributacaotextBox").Text = "18,00"
            Escolher(f, "CFOPcomboBox", "5102")
        End Sub

        ''' <summary>A new operation filled in and saved with F12; the screen lists it for the classification.</summary>
        <Fact>
        Public Sub OperacaoFiscalNovaGravada()
            Abrir(False, {Classe(),
                   Nova(Sub(f)
                            PreencherVenda(f)
                            Roteiro.Tecla(f, Keys.F12)
                            Assert.Equal({"VENDA CONSUMIDOR"}, Roteiro.Controle(Of ComboBox)(f, "OperacaocomboBox").Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray)
                            f.DialogResult = DialogResult.Cancel
                        End Sub)},
                  Sub(p)
                      With p.Executar("SELECT O.COD_TRIBUTACAO, O.PER_TRIBUTACAO, O.COD_SITUACAO, O.FLG_TIPO_OPERACAO, O.FLG_OPERACAO, O.FLG_CGCPF, O.FLG_ESTADO, O.FLG_PRINCIPAL, C.COD_CFOP " &
                                      "FROM TB_OPERACAO_FISCAL O LEFT OUTER JOIN TB_CFOP C ON C.IDE_CFOP = O.IDE_CFOP WHERE O.COD_LOJA = @LOJA AND O.COD_CLASSIFICACAO = @COD",
                                      "@LOJA", sLoja, "@COD", sCodClasse).Rows(0)
                          Assert.Equal("T", CStr(.Item("COD_TRIBUTACAO")).Trim)
                          Assert.Equal(18D, CDec(.Item("PER_TRIBUTACAO")))
                          Assert.Equal("000", .Item("COD_SITUACAO"))
                          Assert.Equal("V", .Item("FLG_TIPO_OPERACAO"))
                          Assert.Equal("S", .Item("FLG_OPERACAO"))
                          Assert.Equal("N", .Item("FLG_CGCPF"))
                          Assert.Equal("D", .Item("FLG_ESTADO"))
                          Assert.Equal("N", .Item("FLG_PRINCIPAL"))
                          Assert.Equal("5102", .Item("COD_CFOP"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>A step on the screen once the classification's operation is loaded for editing.</summary>
        Private Shared Function Carregada(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormFiscal001 AndAlso Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Text <> "" AndAlso
                                                                Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Enabled, .Faz = acao}
        End Function

        ''' <summary>The classification's operation loaded, its rate changed and F12 confirmed: the stored operation takes the new rate.</summary>
        <Fact>
        Public Sub OperacaoFiscalAlteradaGravada()
            Abrir(True, {Classe(),
                          Carregada(Sub(f)
                                        Assert.Equal("18,00", Roteiro.Controle(Of TextBox)(f, "TributacaotextBox").Text)
                                        Roteiro.Controle(Of TextBox)(f, "TributacaotextBox").Text = "12,00"
                                        Roteiro.Tecla(f, Keys.F12)
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub),
                          Roteiro.Aviso("Confirma Alterações?", "Yes")},
                  Sub(p) Assert.Equal(12D, CDec(p.Executar("SELECT PER_TRIBUTACAO FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)(0))))
        End Sub

        ''' <summary>The loaded operation's description changed and saved: the reductions, which the screen does not show, stay as stored.</summary>
        <Fact>
        Public Sub AlteracaoGuardaAsReducoes()
            Abrir(True, {Classe(),
                          Carregada(Sub(f)
                                        Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Text = "VENDA BALCAO"
                                        Roteiro.Tecla(f, Keys.F12)
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub),
                          Roteiro.Aviso("Confirma Alterações?", "Yes")},
                  Sub(p)
                      With p.Executar("SELECT DSC_OPERACAO, PER_REDUCAO, PER_REDUCAOST FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)
                          Assert.Equal("VENDA BALCAO", .Item("DSC_OPERACAO"))
                          Assert.Equal(10D, CDec(.Item("PER_REDUCAO")))
                          Assert.Equal(5D, CDec(.Item("PER_REDUCAOST")))
                      End With
                  End Sub)
        End Sub

        ''' <summary>Opened from a product, the sale operation marked principal and saved for that product alone: the operation is the classification's principal.</summary>
        <Fact>
        Public Sub PrincipalDoProdutoFicaNaOperacao()
            Abrir(True, {Classe(),
                          Carregada(Sub(f)
                                        Roteiro.Controle(Of CheckBox)(f, "PrincipalcheckBox").Checked = True
                                        Roteiro.Tecla(f, Keys.F12)
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub),
                          Roteiro.Aviso("Confirma Alterações?", "Yes"),
                          Roteiro.Aviso("Dados Fiscal Será Alterado Somente Para Esse Produto.")},
                  Sub(p) Assert.Equal("S", p.Executar("SELECT FLG_PRINCIPAL FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)(0)),
                  "P54")
        End Sub

        ''' <summary>A new operation without a description is refused with the field named; nothing is saved.</summary>
        <Fact>
        Public Sub SemDescricaoNaoGrava()
            Abrir(False, {Classe(),
                          Nova(Sub(f)
                                   PreencherVenda(f)
                                   Roteiro.Controle(Of TextBox)(f, "DescricaotextBox").Text = ""
                                   Roteiro.Tecla(f, Keys.F12)
                                   f.DialogResult = DialogResult.Cancel
                               End Sub),
                          Roteiro.Aviso("Digite Uma Descrição !")},
                  Sub(p) Assert.Equal(0, p.Executar("SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows.Count))
        End Sub

        ''' <summary>The principal mark is taken only for a sale: on a purchase it is refused and taken off again; on the sale it is saved.</summary>
        <Fact>
        Public Sub PrincipalSoParaVenda()
            Abrir(False, {Classe(),
                          Nova(Sub(f)
                                   PreencherVenda(f)
                                   Escolher(f, "TipoComboBox", "COMPRA")
                                   Roteiro.Controle(Of CheckBox)(f, "PrincipalcheckBox").Checked = True
                                   Assert.False(Roteiro.Controle(Of CheckBox)(f, "PrincipalcheckBox").Checked)
                                   Escolher(f, "TipoComboBox", "VENDA")
                                   Roteiro.Controle(Of CheckBox)(f, "PrincipalcheckBox").Checked = True
                                   Assert.True(Roteiro.Controle(Of CheckBox)(f, "PrincipalcheckBox").Checked)
                                   Roteiro.Tecla(f, Keys.F12)
                                   f.DialogResult = DialogResult.Cancel
                               End Sub),
                          Roteiro.Aviso("Cadastro Principal é Somente Válido Para a Operação 'Venda' !")},
                  Sub(p) Assert.Equal("S", p.Executar("SELECT FLG_PRINCIPAL FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @LOJA", "@LOJA", sLoja).Rows(0)(0)))
        End Sub

        ''' <summary>The COFINS screen as the operation's COFINS list opens it: F8 on a code that no fiscal operation uses deletes it.</summary>
        <Fact>
        Public Sub CofinsSemUsoExcluido()
            Using oPrograma As New Programa(oBanco, sLoja)
                oPrograma.Executar("INSERT INTO TB_COFINS (COD_COFINS, PER_COFINS, FLAG_COFINS, DTA_ULT_ALTERACAO) VALUES ('00', 0, 'E', GETDATE())")
                Using oForm As New FormPisCOFIS With {._bF4 = True, ._sTipo = "C", ._sFlag = "E"}
                    Roteiro.Durante(Function() oForm.ShowDialog(),
                                    Roteiro.Na(Of FormPisCOFIS)(Sub(f) Roteiro.Tecla(f, Keys.F8)),
                                    Roteiro.Aviso("Registro Deletado com Sucesso"),
                                    Roteiro.Na(Of FormPisCOFIS)(Sub(f) f.DialogResult = DialogResult.Cancel))
                End Using
                Assert.Equal(0, oPrograma.Executar("SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '00'").Rows.Count)
            End Using
        End Sub

    End Class

End Namespace
