Imports Lojas
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P061

    ''' <summary>
    ''' The store register as Manutenção opens it (FormLojas, _bAdmin), saving through its own SQL
    ''' (CommandLojas) into the stand-in's TB_EMPRESAS and reading it back on the next opening.
    ''' </summary>
    Public Class LojasTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Opens the register for the store sLoja with its tables emptied first, plus a stock row per store in aEstoque.</summary>
        Private Function Abrir(ByVal sLoja As String, ByVal aEstoque() As String, ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa)) As FormLojas
            ' _bAdmin is set as Manutenção sets it; the delete test needs the same flag for F8.
            Dim oForm As New FormLojas With {._bAdmin = True}
            ' The check runs inside this Using, so it reads through the Programa while it is still
            ' open.
            Using oPrograma As New Programa(oBanco, sLoja)
                ' Every Abrir starts from empty tables, so rows left by an earlier test never
                ' reach the next one.
                oPrograma.Executar("DELETE FROM TB_PRODUTO_ESTOQUE DELETE FROM TB_EMPRESAS")
                For Each sEstoque As String In aEstoque
                    ' A seeded store gets DSC_LOJA 'BASE ' + code and NRO_CNPJ '0' + code: store 3
                    ' becomes 'BASE 3' with CNPJ '03', the CNPJ that the duplicate test types
                    ' again.
                    oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, NRO_CNPJ) VALUES (@LOJA, 'BASE ' + @LOJA, '0' + @LOJA)", "@LOJA", sEstoque)
                    ' Product 7891 is seeded per store at price 12.5 with stock 8; the new-store
                    ' test expects the copied row to keep 12.5 and start at 0.
                    oPrograma.Executar("INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE) VALUES ('7891', @LOJA, 12.5, 8)", "@LOJA", sEstoque)
                Next
                ' The steps run against the dialog while it is open, and each script ends with a
                ' key that closes it (F9 or Escape).
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                verificar(oPrograma)
            End Using
            Return oForm
        End Function

        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of FormLojas)(acao)
        End Function

        ''' <summary>
        ''' Sets Text directly rather than typing it. The SMTP password carries an apostrophe, so
        ''' reading "se'nha" back unchanged from the table and from the reopened screen shows that
        ''' the form's SQL keeps quotes.
        ''' </summary>
        Private Shared Sub Preencher(ByVal oForm As Form, ByVal sCodigo As String, ByVal sCnpj As String)
            For Each aCampo In {({"CodigoTextBox", sCodigo}), ({"DescricaoTextBox", "LOJA " & sCodigo}), ({"FantasiaTextBox", "CENTRO"}),
                                ({"RazaoTextBox", "CENTRO LTDA"}), ({"CnpjTextBox", sCnpj}), ({"UFComboBox", "SC"}), ({"RamoComboBox", "Medicamentos"}),
                                ({"PortaTextBox", "587"}), ({"SenhaSmtpTextBox", "se'nha"})}
                ' aCampo(0) is the control's name and aCampo(1) the text it gets.
                Roteiro.Controle(Of Control)(oForm, aCampo(0)).Text = aCampo(1)
            Next
        End Sub

        ''' <summary>The copy questions F4 asks when a store is logged in, both answered No.</summary>
        Private Shared ReadOnly aPerguntas() As Roteiro.Passo = {Roteiro.Aviso("Operações Fiscais", "No"), Roteiro.Aviso("Controlados", "No")}

        <Fact>
        Public Sub LojaGravadaVoltaNaProximaAbertura()
            Abrir("1", {}, aPerguntas.Concat({Tela(Sub(f)
                                                        Preencher(f, "1", "11222333000181")
                                                        Roteiro.Tecla(f, Keys.F12)
                                                        Roteiro.Tecla(f, Keys.F9)
                                                    End Sub)}).ToArray,
                  Sub(p)
                      ' PWD_EMAIL is converted to VARCHAR so it compares as a string with the
                      ' typed password.
                      With p.Executar("SELECT DSC_LOJA, NRO_CNPJ, UF, COD_RAMO, NRO_PORTA, FLG_FISCAL, FLG_CODIGO_PRODUTO, CONVERT(VARCHAR, PWD_EMAIL) AS SENHA FROM TB_EMPRESAS WHERE COD_LOJA = '1'").Rows(0)
                          Assert.Equal("LOJA 1", .Item("DSC_LOJA"))
                          Assert.Equal("11222333000181", .Item("NRO_CNPJ"))
                          Assert.Equal("SC", .Item("UF"))
                          ' The combo's "Medicamentos" is stored as the code M and shown again as
                          ' MEDICAMENTOS on reopening.
                          Assert.Equal("M", .Item("COD_RAMO"))
                          Assert.Equal(587, CInt(.Item("NRO_PORTA")))
                          ' FLG_FISCAL and FLG_CODIGO_PRODUTO are never set by Preencher, so B and
                          ' U are what the form writes by itself.
                          Assert.Equal("B", .Item("FLG_FISCAL"))
                          Assert.Equal("U", .Item("FLG_CODIGO_PRODUTO"))
                          Assert.Equal("se'nha", .Item("SENHA"))
                      End With
                  End Sub)

            Dim sLido As String = Nothing
            ' A second opening with no _bAdmin and no reseeding: it must load what the first one
            ' saved, and Escape leaves it.
            Dim oForm As New FormLojas
            Using New Programa(oBanco, "1")
                Roteiro.Durante(Function() oForm.ShowDialog(),
                                Tela(Sub(f)
                                         ' Joined with "|" so a single assertion checks all seven
                                         ' boxes in order.
                                         sLido = String.Join("|", {"CodigoTextBox", "DescricaoTextBox", "CnpjTextBox", "UFComboBox", "RamoComboBox", "PortaTextBox", "SenhaSmtpTextBox"}.
                                                             Select(Function(s) Roteiro.Controle(Of Control)(f, s).Text))
                                         Roteiro.Tecla(f, Keys.Escape)
                                     End Sub))
            End Using
            ' Code 1, description "LOJA " & 1, CNPJ, UF, branch in capitals, port 587 and the
            ' password with its quote, in that order.
            Assert.Equal("1|LOJA 1|11222333000181|SC|MEDICAMENTOS|587|se'nha", sLido)
        End Sub

        ''' <summary>An edit of the loaded store is sent once F12 finds a change; the multi-store box saves as M.</summary>
        <Fact>
        Public Sub AlteracaoDaLojaCarregadaEGravada()
            ' Store 2 is seeded as 'BASE 2' with CNPJ '02', so the form opens with code 2 loaded.
            Abrir("2", {"2"},
                  {Tela(Sub(f)
                            Assert.Equal("2", Roteiro.Controle(Of Control)(f, "CodigoTextBox").Text)
                            Roteiro.Controle(Of Control)(f, "FantasiaTextBox").Text = "FILIAL"
                            Roteiro.Controle(Of Control)(f, "RazaoTextBox").Text = "FILIAL LTDA"
                            Roteiro.Controle(Of Control)(f, "CnpjTextBox").Text = "11222333000181"
                            Roteiro.Controle(Of Control)(f, "UFComboBox").Text = "PR"
                            ' The multi-store box is what makes FLAG_EMPRESA read M below.
                            Roteiro.Controle(Of CheckBox)(f, "MultilojaCheckBox").Checked = True
                            Roteiro.Tecla(f, Keys.F12)
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub)},
                  Sub(p)
                      With p.Executar("SELECT DSC_FANTASIA, UF, FLAG_EMPRESA FROM TB_EMPRESAS WHERE COD_LOJA = '2'").Rows(0)
                          Assert.Equal("FILIAL", .Item("DSC_FANTASIA"))
                          Assert.Equal("PR", .Item("UF"))
                          Assert.Equal("M", .Item("FLAG_EMPRESA"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>A furniture store (X) keeps its branch through an edit; F4 then starts the new store with no port or COFINS version.</summary>
        <Fact>
        Public Sub LojaDeMoveisGuardaORamoEF4LimpaAPorta()
            ' Collects the port and COFINS version of the blank store that F4 starts, separated by
            ' "|".
            Dim sNova As String = Nothing
            Dim oForm As New FormLojas With {._bAdmin = True}
            Using oPrograma As New Programa(oBanco, "2")
                ' Seeds store 2 directly with branch X, port 587 and COFINS version '3', with no
                ' stock rows.
                oPrograma.Executar("DELETE FROM TB_PRODUTO_ESTOQUE DELETE FROM TB_EMPRESAS " &
                                   "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_FANTASIA, NRO_CNPJ, UF, COD_RAMO, NRO_PORTA, COD_VERSAO_COFINS) " &
                                   "VALUES ('2', 'LOJA 2', 'MOVEIS', '11222333000181', 'SC', 'X', 587, '3')")
                Roteiro.Durante(Function() oForm.ShowDialog(),
                                {Tela(Sub(f)
                                          Roteiro.Controle(Of Control)(f, "FantasiaTextBox").Text = "MOVEIS CENTRO"
                                          Roteiro.Tecla(f, Keys.F12)
                                          ' F12 saves the edit first; F4 then raises the copy
                                          ' questions answered by aPerguntas.
                                          Roteiro.Tecla(f, Keys.F4)
                                      End Sub)}.Concat(aPerguntas).Concat(
                                {Tela(Sub(f)
                                          sNova = Roteiro.Controle(Of Control)(f, "PortaTextBox").Text & "|" & Roteiro.Controle(Of Control)(f, "VersaoCofinsTextBox").Text
                                          Roteiro.Tecla(f, Keys.F9)
                                      End Sub)}).ToArray)
                ' After the edit the branch is still X, so saving did not replace it.
                With oPrograma.Executar("SELECT DSC_FANTASIA, COD_RAMO FROM TB_EMPRESAS WHERE COD_LOJA = '2'").Rows(0)
                    Assert.Equal("MOVEIS CENTRO", .Item("DSC_FANTASIA"))
                    Assert.Equal("X", .Item("COD_RAMO"))
                End With
            End Using
            ' "|" means both boxes are empty: the port and COFINS version are not carried over
            ' from store 2.
            Assert.Equal("|", sNova)
        End Sub

        ''' <summary>A code or CNPJ already in use, or an invalid CNPJ, stops the insert at its message.</summary>
        <Fact>
        Public Sub CodigoOuCnpjRepetidoNaoGrava()
            Abrir("3", {"3"},
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F4))}.Concat(aPerguntas).Concat(
                  {Tela(Sub(f)
                            ' Code 3 is already the seeded store, so F12 stops at "Código já
                            ' Utilizado".
                            Preencher(f, "3", "11222333000181")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Código já Utilizado"),
                   Tela(Sub(f)
                            ' Code 4 with CNPJ "03" (the seeded store's CNPJ) stops at "Cnpj
                            ' Inválido".
                            Preencher(f, "4", "03")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Cnpj Inválido"),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))}).ToArray,
                  Sub(p) Assert.Equal(1, p.Executar("SELECT COD_LOJA FROM TB_EMPRESAS").Rows.Count))
        End Sub

        ''' <summary>A new store takes the stock of the logged-in one; F8 (administrator) deletes it with its stock.</summary>
        <Fact>
        Public Sub NovaLojaRecebeOEstoqueEF8AApaga()
            ' Store 5 is seeded with product 7891; new store 6 is saved while 5 is logged in.
            Abrir("5", {"5"},
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F4))}.Concat(aPerguntas).Concat(
                  {Tela(Sub(f)
                            Preencher(f, "6", "11222333000181")
                            Roteiro.Tecla(f, Keys.F12)
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub)}).ToArray,
                  Sub(p)
                      ' The copied row keeps the price 12.5, starts stock at 0 and gets curve D.
                      With p.Executar("SELECT VALOR_VENDA, QTA_ESTOQUE, CURVA_ABCQ FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '6' AND COD_PRODUTO = '7891'").Rows(0)
                          Assert.Equal(12.5D, CDec(.Item("VALOR_VENDA")))
                          Assert.Equal(0D, CDec(.Item("QTA_ESTOQUE")))
                          Assert.Equal("D", .Item("CURVA_ABCQ"))
                      End With
                  End Sub)

            ' A second administrator opening, needed for F8, finds the store again through F3's
            ' browser.
            Dim oForm As New FormLojas With {._bAdmin = True}
            Using oPrograma As New Programa(oBanco, "5")
                Roteiro.Durante(Function() oForm.ShowDialog(),
                                Tela(Sub(f) Roteiro.Tecla(f, Keys.F3)),
                                Roteiro.Na(Of Almevik.FormbrowsePrd)(Sub(f)
                                                                         Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "DataGrid")
                                                                         ' Puts the grid's current cell on the row of store
                                                                         ' 6; First throws if that row is not listed.
                                                                         oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("COD_LOJA").Value) = "6").Cells("COD_LOJA")
                                                                         Roteiro.Tecla(oGrade, Keys.Enter)
                                                                     End Sub),
                                Tela(Sub(f) Roteiro.Tecla(f, Keys.F8)),
                                Roteiro.Aviso("Confirma Exclusão da Loja", "Yes"),
                                Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)))
                ' Store 6 and its stock rows are gone, while store 5's single stock row is left as
                ' it was.
                Assert.Equal(0, oPrograma.Executar("SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '6'").Rows.Count)
                Assert.Equal(0, oPrograma.Executar("SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '6'").Rows.Count)
                Assert.Equal(1, oPrograma.Executar("SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '5'").Rows.Count)
            End Using
        End Sub

        ''' <summary>With the logged-in store missing and products in the database, a new store is refused.</summary>
        <Fact>
        Public Sub SemALojaPrincipalNaoCadastraOutra()
            ' The logged-in store 8 has no row, and store 9's stock means products exist, so
            ' saving store 7 gives two messages and inserts nothing.
            Abrir("8", {"9"},
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F4))}.Concat(aPerguntas).Concat(
                  {Tela(Sub(f)
                            Preencher(f, "7", "11222333000181")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Deve-se Utilizar Outro Sistema"),
                   Roteiro.Aviso("Não Foi Possível Cadastrar"),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))}).ToArray,
                  Sub(p) Assert.Equal(0, p.Executar("SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '7'").Rows.Count))
        End Sub

    End Class

End Namespace
