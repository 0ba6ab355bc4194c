' Scripts the product register form through its dialogs and checks what it writes to the database
' for a store that belongs to one test. Each test builds a list of steps, usually the shared
' Entrada steps followed by its own screen actions and expected messages. Abrir then inserts the
' store's company row, runs an optional preparar callback that seeds products, and opens the form
' modally while the steps play. After the form closes, it hands the same open program to
' verificar. Tests that change bAtivacao or sLoja must do so before calling Abrir, because Abrir
' reads both when it builds the store and the form.
Imports Almevik
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P053

    ''' <summary>
    ''' The product register as FormProduto's Cadastro opens it (New FormPro001.FormPro001, ShowDialog),
    ''' on a store of its own in the stand-in's LOJA database whose company row the program reads as
    ''' at its start.
    ''' </summary>
    Partial Public Class ProdutoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' The class fixture shared by every test in the class; each Programa that Abrir opens is
        ''' built on it.
        ''' </summary>
        Private ReadOnly oBanco As StandIn
        ''' <summary>
        ''' A random store code, such as "P3F9A0C" ("P" plus six uppercase hex characters), so each
        ''' test instance gets its own TB_EMPRESAS row and stock rows; the kit tests replace it with
        ''' a four-character code before calling Abrir.
        ''' </summary>
        Private sLoja As String = "P" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        ''' <summary>
        ''' Copied into the form's _bAtivacao by Abrir; tests that go into existing products or use
        ''' F4 set it to False before calling Abrir.
        ''' </summary>
        Private bAtivacao As Boolean = True

        ''' <summary>
        ''' xUnit passes the one StandIn instance shared by the whole class.
        ''' </summary>
        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Opens the register with the menu's flags, plays aPassos and hands the program to verificar.</summary>
        Private Sub Abrir(ByVal aPassos() As Roteiro.Passo, Optional ByVal verificar As Action(Of Programa) = Nothing, Optional ByVal preparar As Action(Of Programa) = Nothing)
            ' The Using block keeps the program open through both the dialog and verificar, so the
            ' checks read the same connection the form wrote through.
            Using oPrograma As New Programa(oBanco, sLoja)
                ' Shared static settings are assigned on every call, so each test starts in
                ' single-store mode as user 00001 whatever ran before.
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                oPrograma.Executar("IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '53') " &
                                   "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('53', 'PERFUMARIA')")
                ' A plain INSERT with no existence check; this relies on sLoja being new for each
                ' test instance. FLG_FISCAL 'N' is set here, unlike the web-service store that
                ' uses 'I'.
                oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_FANTASIA, UF, NRO_CNPJ, COD_REGIME, FLG_FISCAL, FLG_CODIGO_PRODUTO, " &
                                   "DTA_FATURAMENTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, COD_RAMO) " &
                                   "VALUES (@LOJA, 'LOJA TESTE', 'LOJA TESTE', 'SP', '11222333000181', '3', 'N', 'N', GETDATE(), 2, 2, 'F')", "@LOJA", sLoja)
                ' The store's company row is loaded into drEmpresa before the form is created, the
                ' way the program holds it from its start.
                Auxiliares.Publicas.drEmpresa = oPrograma.Executar(StringConexao.Empresas(sLoja)).Rows(0)
                ' Seed data goes in after the store exists and before the form is built, so the
                ' form finds those products when it opens.
                If preparar IsNot Nothing Then preparar(oPrograma)
                ' The flags the menu sets: admin on, total off, and activation taken from the
                ' field.
                Dim oForm As New FormPro001.FormPro001
                oForm._bAdmin = True
                oForm._bTotal = False
                oForm._bAtivacao = bAtivacao
                ' Roteiro.Durante runs ShowDialog while matching aPassos, in order, against the
                ' windows and messages that appear; most scripts end with the discount question
                ' answered No.
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                ' Runs only after ShowDialog has returned, so it checks what the form saved and
                ' not its in-progress state.
                If verificar IsNot Nothing Then verificar(oPrograma)
            End Using
        End Sub

        ''' <summary>Past the selection (F12, then leaving the list with F9) to the register itself.</summary>
        Private Shared ReadOnly Entrada As Roteiro.Passo() = {
            Roteiro.Na(Of Sel001.FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F12)),
            Roteiro.Na(Of Formsl001)(Sub(f) Roteiro.Tecla(f, Keys.F9))}

        ''' <summary>
        ''' Wraps an action as a step for FormPro001, so the scripts don't repeat the generic type
        ''' each time.
        ''' </summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of FormPro001.FormPro001)(acao)
        End Function

        Private Shared Sub Texto(ByVal oForm As Form, ByVal sNome As String, ByVal sTexto As String)
            ' Looks up a control on the form by name and overwrites its Text; every field the
            ' scripts fill in goes through this.
            Roteiro.Controle(Of Control)(oForm, sNome).Text = sTexto
        End Sub

        ''' <summary>A store without products offers a new one at once; typed in: the code (Enter), then description, line, cost, margin and price; F12 saves it.</summary>
        Private Shared Function Novo(ByVal sCodigo As String, ByVal sLinha As String) As Roteiro.Passo()
            ' The steps follow the dialogs in order: new product Yes, keep shown data No, the
            ' blank-code notice, the code, then the remaining fields. With sLinha set to "",
            ' LinhaComboBox stays empty, which SemLinhaNaoGrava expects F12 to refuse.
            Return Entrada.Concat({
                Roteiro.Aviso("Cadastrar Novo Produto ?", "Yes"),
                Roteiro.Aviso("Manter Dados do Produto Visualizado ?", "No"),
                Roteiro.Aviso("Código de Produto em Branco."),
                Tela(Sub(f)
                         Texto(f, "CodigoTextBox", sCodigo)
                         ' Enter on the code box submits the code before any other field is
                         ' filled; the next step acts on the form again after that.
                         Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "CodigoTextBox"), Keys.Enter)
                     End Sub),
                Tela(Sub(f)
                         ' Values use comma decimals. A cost of 10,00 with a 50,0000 margin gives
                         ' 10 × 1.5 = 15,00, the same as the typed price;
                         ' ProdutoNovoGravadoComPrecos reads back 10, 50, 15 and a package size of
                         ' 12.
                         Texto(f, "DescricaoTextBox", "SABONETE TESTE")
                         Texto(f, "LinhaComboBox", sLinha)
                         Texto(f, "EmbalagemTextBox", "12")
                         Texto(f, "PrecocompraTextBox", "10,00")
                         Texto(f, "MargemTextBox", "50,0000")
                         Texto(f, "PrecoVendaTextBox", "15,00")
                         ' PerformClick raises the button's Click as if F12 were chosen on screen.
                         Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                     End Sub)}).ToArray
        End Function

        ''' <summary>The register opens on the product selection; leaving it closes the register.</summary>
        <Fact>
        Public Sub AbreNaSelecaoESaiSemEscolher()
            ' F9 on the first selection screen leaves right away; the register still asks the
            ' discount question on the way out, answered No.
            Abrir({Roteiro.Na(Of Sel001.FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F9)), Roteiro.Aviso("Permitir Desconto na Venda ?", "No")})
        End Sub

        ''' <summary>A new product is saved with its prices in the store and read back on the screen.</summary>
        <Fact>
        Public Sub ProdutoNovoGravadoComPrecos()
            ' "53" plus eight hex characters from a GUID, such as "53A1B2C3D4", so repeated runs
            ' on the same database never reuse a product code.
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' After saving, F9Button is clicked and the discount question answered. The "Código já
            ' Cadastrado" notice that follows only appears because the product now exists under
            ' that code.
            Abrir(Novo(sCodigo, "PERFUMARIA").Concat({
                      Tela(Sub(f) Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()),
                      Roteiro.Aviso("Permitir Desconto na Venda ?", "No"),
                      Roteiro.Aviso("Código já Cadastrado Para o Produto SABONETE TESTE !")}).ToArray,
                  Sub(oPrograma)
                      ' Joins the basic and stock rows for this product in this store only, so
                      ' exactly one row is expected.
                      Dim dt As DataTable = oPrograma.Executar("SELECT B.DSC_PRODUTO, B.COD_LINHA_PRODUTO, E.VALOR_COMPRA, E.PER_MARGEM, E.VALOR_VENDA, E.QTA_EMBALAGEM " &
                                                               "FROM TB_PRODUTO_BASICO B JOIN TB_PRODUTO_ESTOQUE E ON E.COD_PRODUTO = B.COD_PRODUTO " &
                                                               "WHERE B.COD_PRODUTO = @PROD AND E.COD_LOJA = @LOJA", "@PROD", sCodigo, "@LOJA", sLoja)
                      Assert.Equal(1, dt.Rows.Count)
                      Assert.Equal("SABONETE TESTE", dt.Rows(0)("DSC_PRODUTO").ToString.Trim)
                      Assert.Equal("53", dt.Rows(0)("COD_LINHA_PRODUTO").ToString.Trim)
                      ' CDec makes these comparisons independent of the numeric type each column
                      ' returns.
                      Assert.Equal(10D, CDec(dt.Rows(0)("VALOR_COMPRA")))
                      Assert.Equal(50D, CDec(dt.Rows(0)("PER_MARGEM")))
                      Assert.Equal(15D, CDec(dt.Rows(0)("VALOR_VENDA")))
                      Assert.Equal(12D, CDec(dt.Rows(0)("QTA_EMBALAGEM")))
                  End Sub)
        End Sub

        ''' <summary>
        ''' A new product (F4) whose code is another product's alternate code in the store is refused at F12; with
        ''' the code corrected, F12 saves it.
        ''' </summary>
        <Fact>
        Public Sub CodigoAlternativoRecusadoECorrigidoGrava()
            ' Three distinct codes: the product seeded by preparar, its alternate code beginning
            ' with "7", and the code used to correct the entry.
            Dim sExistente As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            Dim sAlternativo As String = "7" & Guid.NewGuid.ToString("N").Substring(0, 9).ToUpper
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' Must be set before Abrir, which copies it into the form.
            bAtivacao = False
            ' F4 starts a new product from the register itself; unlike Novo, no blank-code notice
            ' is expected before the code is typed.
            Abrir(Entrada.Concat({
                      Tela(Sub(f) Roteiro.Controle(Of Button)(f, "F4Button").PerformClick()),
                      Roteiro.Aviso("Cadastrar Novo Produto ?", "Yes"),
                      Roteiro.Aviso("Manter Dados do Produto Visualizado ?", "No"),
                      Tela(Sub(f)
                               ' The seeded alternate code is typed as the new product's own code;
                               ' this is what the later F12 must refuse.
                               Texto(f, "CodigoTextBox", sAlternativo)
                               Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "CodigoTextBox"), Keys.Enter)
                           End Sub),
                      Tela(Sub(f)
                               Texto(f, "DescricaoTextBox", "SABONETE TESTE")
                               Texto(f, "LinhaComboBox", "PERFUMARIA")
                               Texto(f, "EmbalagemTextBox", "12")
                               Texto(f, "PrecocompraTextBox", "10,00")
                               Texto(f, "MargemTextBox", "50,0000")
                               Texto(f, "PrecoVendaTextBox", "15,00")
                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                           End Sub),
                      Roteiro.Aviso("Certifique-se que o Campo Embalagem"),
                      Roteiro.Aviso("Código de Produto já Cadastrado Como Alternativo Para o Produto " & sExistente),
                      Tela(Sub(f)
                               ' After the refusal the form stays open, so only the code box
                               ' changes before F12 is clicked again; the packaging notice shows
                               ' again before the save.
                               Texto(f, "CodigoTextBox", sCodigo)
                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                           End Sub),
                      Roteiro.Aviso("Certifique-se que o Campo Embalagem"),
                      Tela(Sub(f) f.Close()),
                      Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).ToArray,
                  Sub(oPrograma) Assert.Equal(1, oPrograma.Executar("SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD AND COD_LOJA = @LOJA",
                                                                    "@PROD", sCodigo, "@LOJA", sLoja).Rows.Count),
                  Sub(oPrograma)
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO, COD_LINHA_PRODUTO) VALUES (@PROD, 'CREME TESTE', 'CREME TESTE', '53')", "@PROD", sExistente)
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                                         "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')", "@LOJA", sLoja, "@PROD", sExistente)
                      ' COD_LOJA ties the alternate code to this store; the refusal is expected
                      ' for this store's new product.
                      oPrograma.Executar("INSERT INTO TB_CODIGO_ALTERNATIVO (COD_PRODUTO, COD_ALTERNATIVO, COD_FABRICANTE, COD_LOJA, STATUS_ALTERNATIVO) VALUES (@PROD, @ALT, '530', @LOJA, 'A')",
                                         "@PROD", sExistente, "@ALT", sAlternativo, "@LOJA", sLoja)
                  End Sub)
        End Sub

        ''' <summary>With the line forced (the store's default), a product without one is refused and not saved.</summary>
        <Fact>
        Public Sub SemLinhaNaoGrava()
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' The "Obrigatório Informar Linha !" refusal comes straight after Novo's F12; the form
            ' is then closed, and zero rows in TB_PRODUTO_BASICO confirm that nothing was saved.
            Abrir(Novo(sCodigo, "").Concat({
                      Roteiro.Aviso("Obrigatório Informar Linha !"),
                      Tela(Sub(f) f.Close()),
                      Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).ToArray,
                  Sub(oPrograma) Assert.Equal(0, oPrograma.Executar("SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sCodigo).Rows.Count))
        End Sub

        ''' <summary>
        ''' F6 on a product of the store opens its alternate codes (FormPro002): a supplier's code listed
        ''' with F3 and saved with F12 is kept for the product in the store.
        ''' </summary>
        <Fact>
        Public Sub CodigoAlternativoGravadoNaLoja()
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            bAtivacao = False
            ' Entrada leads to the register showing the product that preparar seeded, and F6 then
            ' opens FormPro002 for it.
            Abrir(Entrada.Concat({
                      Tela(Sub(f) Roteiro.Controle(Of Button)(f, "F6Button").PerformClick()),
                      Roteiro.Na(Of FormPro001.FormPro002)(Sub(f)
                                                               ' F3 adds code ALT53 with supplier 530 to the form's
                                                               ' list, and F12 saves it after the "Confirma
                                                               ' Alterações ?" question is answered Yes.
                                                               Texto(f, "CodigoTextBox", "ALT53")
                                                               Texto(f, "FornecedorTextBox", "530")
                                                               Roteiro.Controle(Of Button)(f, "F3Button").PerformClick()
                                                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                           End Sub),
                      Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                      Tela(Sub(f) f.Close()),
                      Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).ToArray,
                  Sub(oPrograma) Assert.Equal(1, oPrograma.Executar("SELECT COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO WHERE RTRIM(COD_PRODUTO) = @PROD AND COD_ALTERNATIVO = 'ALT53' " &
                                                                    "AND COD_FABRICANTE = '530' AND COD_LOJA = @LOJA", "@PROD", sCodigo, "@LOJA", sLoja).Rows.Count),
                  Sub(oPrograma)
                      ' Supplier 530 is created only once per database; the alternate code refers
                      ' to it through COD_FABRICANTE.
                      oPrograma.Executar("IF NOT EXISTS (SELECT 1 FROM TB_FABRICANTE WHERE COD_FABRICANTE = '530') " &
                                         "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE) VALUES ('530', 'DISTRIBUIDORA 53', 'DISTRIBUIDORA 53 LTDA', 'A', 'F')")
                      ' The product and its stock row in this store; the check uses RTRIM on
                      ' COD_PRODUTO so padded values still match sCodigo.
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO, COD_LINHA_PRODUTO) VALUES (@PROD, 'CREME TESTE', 'CREME TESTE', '53')", "@PROD", sCodigo)
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                                         "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')", "@LOJA", sLoja, "@PROD", sCodigo)
                  End Sub)
        End Sub

        ''' <summary>
        ''' The Kit box on a product of the store opens its kit (FormKit001): a component found by a search typed through
        ''' the display with a space in it, its quantity and F12 are kept as the product's kit in the store.
        ''' </summary>
        <Fact>
        Public Sub KitComComponentePesquisadoPeloNome()
            ' The kit product and the component that the search must find.
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            Dim sComponente As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' TB_KIT keeps store codes of four characters, as the program's stores have.
            sLoja = "K" & Guid.NewGuid.ToString("N").Substring(0, 3).ToUpper
            bAtivacao = False
            Abrir(Entrada.Concat({
                      Tela(Sub(f) Roteiro.Controle(Of CheckBox)(f, "KitCheckBox").Checked = True),
                      Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                      New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormPro001.FormKit001 AndAlso Roteiro.Mostrada(f),
                                              .Faz = Sub(f)
                                                         ' Keys are sent one by one through Teclado, so the
                                                         ' form's own key handling runs. "SABONETE L", with
                                                         ' its space, matches the start of "SABONETE LIQUIDO"
                                                         ' but not "CREME TESTE". Return picks the match, "2"
                                                         ' is the quantity, and Return then F12 save it.
                                                         Teclado.Digita(f, "SABONETE L")
                                                         Teclado.Tecla(f, "Return")
                                                         Teclado.Digita(f, "2")
                                                         Teclado.Envia(f, "Return", "F12")
                                                     End Sub},
                      Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                      Tela(Sub(f) f.Close())}).ToArray,
                  Sub(oPrograma)
                      ' One kit row is expected, holding the component and quantity 2 for this
                      ' store.
                      Dim dt As DataTable = oPrograma.Executar("SELECT COD_PRODUTO, QTA_PEDIDO FROM TB_KIT WHERE COD_KIT = @PROD AND COD_LOJA = @LOJA", "@PROD", sCodigo, "@LOJA", sLoja)
                      Assert.Equal(1, dt.Rows.Count)
                      Assert.Equal(sComponente, dt.Rows(0)("COD_PRODUTO").ToString.Trim)
                      Assert.Equal(2D, CDec(dt.Rows(0)("QTA_PEDIDO")))
                  End Sub,
                  Sub(oPrograma)
                      For Each aProduto In {({sCodigo, "CREME TESTE"}), ({sComponente, "SABONETE LIQUIDO"})}
                          oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO, COD_LINHA_PRODUTO) VALUES (@PROD, @DSC, @DSC, '53')", "@PROD", aProduto(0), "@DSC", aProduto(1))
                          oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                                             "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')", "@LOJA", sLoja, "@PROD", aProduto(0))
                      Next
                  End Sub)
        End Sub

        ''' <summary>A component added and not saved yet stays in the kit while a saved one is marked (F5) and deleted (F8); F12 then saves it.</summary>
        <Fact>
        Public Sub KitExcluiMarcadoEGuardaONovo()
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            Dim sComponente As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' A third product, already saved in the kit by preparar, for F5 and F8 to remove.
            Dim sSalvo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            sLoja = "K" & Guid.NewGuid.ToString("N").Substring(0, 3).ToUpper
            bAtivacao = False
            Abrir(Entrada.Concat({
                      Tela(Sub(f) Roteiro.Controle(Of CheckBox)(f, "KitCheckBox").Checked = True),
                      Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                      New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormPro001.FormKit001 AndAlso Roteiro.Mostrada(f),
                                              .Faz = Sub(f)
                                                         Teclado.Digita(f, "SABONETE L")
                                                         Teclado.Tecla(f, "Return")
                                                         Teclado.Digita(f, "2")
                                                         ' F5 and F8 follow the quantity entry of the new
                                                         ' component, then F12 saves. The check below expects
                                                         ' only sComponente to remain, so the row removed is
                                                         ' the seeded sSalvo.
                                                         Teclado.Envia(f, "Return", "F5", "F8", "F12")
                                                     End Sub},
                      Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                      Tela(Sub(f) f.Close())}).ToArray,
                  Sub(oPrograma)
                      Dim dt As DataTable = oPrograma.Executar("SELECT COD_PRODUTO FROM TB_KIT WHERE COD_KIT = @PROD AND COD_LOJA = @LOJA", "@PROD", sCodigo, "@LOJA", sLoja)
                      ' Comparing the whole array shows both that sSalvo is gone and that no other
                      ' row remains.
                      Assert.Equal({sComponente}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString.Trim).ToArray)
                  End Sub,
                  Sub(oPrograma)
                      For Each aProduto In {({sCodigo, "CREME TESTE"}), ({sComponente, "SABONETE LIQUIDO"}), ({sSalvo, "ESPONJA TESTE"})}
                          oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO, COD_LINHA_PRODUTO) VALUES (@PROD, @DSC, @DSC, '53')", "@PROD", aProduto(0), "@DSC", aProduto(1))
                          oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                                             "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')", "@LOJA", sLoja, "@PROD", aProduto(0))
                      Next
                      ' The kit's existing row: component sSalvo, quantity 1, in this store.
                      oPrograma.Executar("INSERT INTO TB_KIT (COD_KIT, COD_PRODUTO, QTA_PEDIDO, COD_LOJA, DTA_ULT_ALTERACAO) VALUES (@PROD, @COMP, 1, @LOJA, GETDATE())", "@PROD", sCodigo, "@COMP", sSalvo, "@LOJA", sLoja)
                  End Sub)
        End Sub

        ''' <summary>
        ''' F7 opens the report list (FormImprime): the price row chosen with the arrows and Enter typed through the display
        ''' start the price report, which lists the store's product with its prices.
        ''' </summary>
        <Fact>
        Public Sub RelatorioDePrecoPelasSetasEEnterNaLista()
            Dim sCodigo As String = "53" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
            ' Filled in by the FormRelatorio step; if that window never appears, it stays Nothing
            ' and Assert.Contains fails.
            Dim sRelatorio As String = Nothing
            bAtivacao = False
            ' F7 asks "Confirma Alterações ?", answered No. In FormImprime, four Down keys and
            ' Return pick the price report, FormLinha's F12 with Yes selects all lines, and then
            ' the report window appears.
            Abrir(Entrada.Concat({
                      Tela(Sub(f) Roteiro.Controle(Of Button)(f, "F7Button").PerformClick()),
                      Roteiro.Aviso("Confirma Alterações ?", "No"),
                      Roteiro.Na(Of FormPro001.FormImprime)(Sub(f) Teclado.Envia(f, "Down", "Down", "Down", "Down", "Return")),
                      Roteiro.Na(Of FormLinha)(Sub(f) Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()),
                      Roteiro.Aviso("Confirma Seleção de Todas as Linhas ?", "Yes"),
                      New Roteiro.Passo With {.Quando = Function(f) f.Name = "FormRelatorio",
                                              .Faz = Sub(f)
                                                         ' The text is read before Cancel dismisses the
                                                         ' report window, then FormImprime is cancelled as
                                                         ' well.
                                                         sRelatorio = Roteiro.Controle(Of TextBox)(f, "RelatorioTextBox").Text
                                                         f.DialogResult = DialogResult.Cancel
                                                     End Sub},
                      Roteiro.Na(Of FormPro001.FormImprime)(Sub(f) f.DialogResult = DialogResult.Cancel),
                      Tela(Sub(f) f.Close()),
                      Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).ToArray,
                  Nothing,
                  Sub(oPrograma)
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO) VALUES (@PROD, 'CREME TESTE', '53')", "@PROD", sCodigo)
                      oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                                         "VALUES (@LOJA, @PROD, 10, 50, 15, 1, 'S', 'A')", "@LOJA", sLoja, "@PROD", sCodigo)
                  End Sub)
            Assert.Contains("RELATÓRIO LISTA DE PREÇO", sRelatorio)
            ' A regex with one or more spaces between columns, so it matches a row such as
            ' "53A1B2C3D4   CREME TESTE   PERFUMARIA   10,00 50,0000   15,00"; the code is
            ' uppercase hex, so it adds no regex metacharacters.
            Assert.Matches(sCodigo & " +CREME TESTE +PERFUMARIA +10,00 50,0000 +15,00", sRelatorio)
        End Sub

    End Class

End Namespace
