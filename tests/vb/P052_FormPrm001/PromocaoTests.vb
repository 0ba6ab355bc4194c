' Plays the promotion screen through its keys and dialogs, then checks what it wrote with fresh
' queries. Abrir resets the promotion tables and seeds store 52 with one product selling at 15. It
' then runs an optional setup on the same Programa and shows the form under Roteiro.Durante with
' the test's steps. Steps built by Tela act only on a form that the Shown handler has put into the
' shared oMostrados. A failing check there is stored in the shared oFalha and closes the form, and
' Abrir rethrows it when the dialog is over. NovaTabela, Selecao, Carrega and Sai supply common
' openings and endings that each test joins to its own steps with Concat.
Imports Almevik
Imports Sel001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P052

    ''' <summary>
    ''' The promotion screen as 060's FormProduto opens it (New FormPrm001.FormPrm001, ShowDialog), played
    ''' through its keys against the SQL Server stand-in: a table typed in, its products from the selection
    ''' screen, the discount entered on the grid, F12 to save; what it writes is read back from the database.
    ''' </summary>
    Public Class PromocaoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' Store and product codes used by every test. Abrir deletes and reseeds this product on
        ''' each run, so no test inherits another test's stock rows.
        ''' </summary>
        Private Const Loja As String = "52"
        Private Const Produto As String = "5200001"
        ''' <summary>
        ''' Kept from the constructor so that Abrir and Ler can each open their own Programa on it.
        ''' </summary>
        Private ReadOnly oBanco As StandIn
        ''' <summary>
        ''' Shared so that the Shared steps from Tela can see it. It holds the forms whose Shown
        ''' handler has run and is emptied at the end of each Abrir.
        ''' </summary>
        Private Shared ReadOnly oMostrados As New HashSet(Of Form)
        ''' <summary>
        ''' The first exception raised inside a Tela step during the current run, or Nothing. It is
        ''' shared across tests, so Abrir resets it before each form is shown.
        ''' </summary>
        Private Shared oFalha As Exception

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Runs the screen in the program's working folder, with one product of the store on sale at 15,00.</summary>
        Private Sub Abrir(ByVal acao As Action(Of Programa), ParamArray aPassos() As Roteiro.Passo)
            ' One Programa per run, disposed in the Finally whether the steps passed or failed.
            Dim oPrograma As New Programa(oBanco, Loja)
            Try
                ' One batch. It empties the product and line tables entirely, and the store and
                ' header tables except code '0'. It makes sure store 52 exists, with a fixed
                ' billing date inside the month that Cabecalho types. It deletes both product
                ' codes and recreates only 5200001, at cost 10, margin 50 and sale 15 with four in
                ' stock. 5200002 comes back only in the test that adds it.
                oPrograma.Executar("DELETE FROM TB_PROMO_PRODUTO DELETE FROM TB_PROMO_LINHA DELETE FROM TB_PROMO_LOJA WHERE COD_PROMOCAO <> '0' DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO <> '0' " &
                                   "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA) INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES (@LOJA, 'PROMO', 'M', 'SP') " &
                                   "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240320', IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = @LOJA " &
                                   "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN (@PROD, '5200002') DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN (@PROD, '5200002') " &
                                   "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO) VALUES (@PROD, 'PROMO PRODUTO', '52') " &
                                   "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) " &
                                   "VALUES (@LOJA, @PROD, 10, 10, 50, 15, 1, 4, 'A')", "@PROD", Produto, "@LOJA", Loja)
                ' The flag is global, so it is reset on each run before the test's own setup.
                ProPublicas.bMultiloja = False
                ' The setup runs after the standard seed and on the same Programa, so it can add
                ' to that seed or replace it.
                If acao IsNot Nothing Then acao(oPrograma)
                ' Cleared before the form is shown, so a failure left over from an earlier run
                ' can't be reported for this one.
                oFalha = Nothing
                ' An exception from Durante is swallowed only when a Tela step has already
                ' recorded one. That keeps the first failed check as the one reported, while any
                ' other exception escapes unchanged.
                Try
                    Roteiro.Durante(Function()
                                        Using oForm As New FormPrm001.FormPrm001
                                            AddHandler oForm.Shown, Sub()
                                                                        ' A grid narrow enough that F4 scrolls it to its far columns, whatever the machine's fonts.
                                                                        Grade(oForm).Width = 400
                                                                        ' Added only after the width is set, so no Tela step
                                                                        ' can touch the grid before that.
                                                                        oMostrados.Add(oForm)
                                                                    End Sub
                                            ' ShowDialog's result goes back to Roteiro.Durante,
                                            ' and the Using disposes the form after it returns.
                                            Return oForm.ShowDialog()
                                        End Using
                                    End Function, aPassos)
                Catch ex As Exception When oFalha IsNot Nothing
                End Try
                ' Cleared before any rethrow, so this run's disposed forms can't match steps in
                ' later runs.
                oMostrados.Clear()
                ' The new exception carries the stored failure's message and keeps that failure as
                ' its inner exception, with its original stack.
                If oFalha IsNot Nothing Then Throw New Exception(oFalha.Message, oFalha)
            Finally
                oPrograma.Dispose()
            End Try
        End Sub

        ''' <summary>A step on the promotion screen once it is shown (its Load already lets the timer in, and Shown clears the screen).</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            ' Quando matches a form only once it is in oMostrados, which happens at the end of its
            ' Shown handler.
            Return New Roteiro.Passo With {.Quando = Function(f) oMostrados.Contains(f),
                                           .Faz = Sub(f)
                                                      Try
                                                          acao(f)
                                                      Catch ex As Exception
                                                          ' A failed check ends the screen, and the test reports it.
                                                          oFalha = If(oFalha, ex)
                                                          ' The If keeps only the first failure when several
                                                          ' steps fail. Closing the form makes ShowDialog
                                                          ' return, so that Abrir can rethrow the failure.
                                                          f.Close()
                                                      End Try
                                                  End Sub}
        End Function

        Private Shared Sub Texto(ByVal oForm As Form, ByVal sNome As String, ByVal sTexto As String)
            ' Text is set directly without keystrokes, so no key handler of the control runs for
            ' it; Enter or F12 is sent separately where a step needs one.
            Roteiro.Controle(Of Control)(oForm, sNome).Text = sTexto
        End Sub

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            ' Every grid check and grid edit in these tests reaches the product grid through this
            ' name.
            Return Roteiro.Controle(Of DataGridView)(oForm, "ProdutoDataGridView")
        End Function

        ''' <summary>The table code typed and Enter: a code not yet used offers a new table.</summary>
        Private Shared Function NovaTabela(ByVal sCodigo As String) As Roteiro.Passo()
            Return {Tela(Sub(f)
                             Texto(f, "Tabela1TextBox", sCodigo)
                             ' Enter on a code that has no table brings up the question about
                             ' including a new one, which the paired Aviso answers Yes.
                             Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "Tabela1TextBox"), Keys.Enter)
                         End Sub),
                    Roteiro.Aviso("Inclui  Nova Tabela ?", "Yes")}
        End Function

        ''' <summary>The selection screen picks the store's product by its description.</summary>
        Private Shared Function Selecao() As Roteiro.Passo
            ' Both bounds hold the seeded description, so the range covers only products described
            ' that way, and F12 confirms. In PromocaoPorProdutoGravadaComDescontoNaLoja both
            ' products match.
            Return Roteiro.Na(Of FrmSel001)(Sub(f)
                                                Texto(f, "DescricaodeTextBox", "PROMO PRODUTO")
                                                Texto(f, "descricaoateTextBox", "PROMO PRODUTO")
                                                Roteiro.Tecla(f, Keys.F12)
                                            End Sub)
        End Function

        Private Shared Sub Clica(ByVal oForm As Form, ByVal sNome As String)
            Dim oBotao As Object = Roteiro.Controle(Of Control)(oForm, sNome)
            ' Late binding: the call reaches PerformClick on whatever control the name finds, a
            ' button or a radio button alike.
            oBotao.PerformClick()
        End Sub

        ''' <summary>The header a new table needs: description and validity.</summary>
        Private Shared Sub Cabecalho(ByVal oForm As Form)
            Texto(oForm, "Tabela2TextBox", "SEMANA DO TESTE")
            ' Dates are typed as dd/MM/yyyy into the masked boxes. The tests read them back from
            ' DTA_INIVAL and DTA_FIMVAL as the first and last day of that month.
            Texto(oForm, "InicioMaskedTextBox", "01/03/2024")
            Texto(oForm, "FinalMaskedTextBox", "31/03/2024")
        End Sub

        ''' <summary>A table already saved for the store, inactive ("E") or active: by product, 20% off the product.</summary>
        Private Shared Sub Existente(ByVal oProg As Programa, ByVal sStatus As String)
            ' Writes table 522, linked to store 52, with the seeded product at 20% off; its stored
            ' final price 12 is 15 less 20%. The status comes in as a parameter, so the same seed
            ' serves an inactive table and an active one.
            oProg.Executar("INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_TABELA, FLAG_IDENTIFICA, FLAG_CRM, FLAG_CLI, FLAG_PROMOCAO, FLAG_SHARE, PER_INDICE, FLAG_ECOMMERCE, COD_ECOMMERCE, DTA_ULT_ALTERACAO) " &
                           "VALUES ('522', 'QUINZENA', '20240301', '20240315', @STATUS, 'P', 'N', 'N', 'N', 'D', 'L', 0, 'N', '', GETDATE()) " &
                           "INSERT INTO TB_PROMO_LOJA (COD_LOJA, COD_PROMOCAO, DTA_ULT_ALTERACAO) VALUES (@LOJA, '522', GETDATE()) " &
                           "INSERT INTO TB_PROMO_PRODUTO (COD_PRODUTO, COD_PROMOCAO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO, QTD_PAGUE, QTD_COMPRE, DTA_ULT_ALTERACAO) " &
                           "VALUES (@PROD, '522', 20, 12, 'A', 0, 0, GETDATE())", "@STATUS", sStatus, "@LOJA", Loja, "@PROD", Produto)
        End Sub

        ''' <summary>Table 522 typed and Enter: the browse of the tables found, confirmed.</summary>
        Private Shared Function Carrega() As Roteiro.Passo()
            ' Code 522 already exists, so Enter opens FormbrowsePrd instead of the new-table
            ' question. Enter on that browse's grid confirms its current row.
            Return {Tela(Sub(f)
                             Texto(f, "Tabela1TextBox", "522")
                             Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "Tabela1TextBox"), Keys.Enter)
                         End Sub),
                    Roteiro.Na(Of FormbrowsePrd)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter))}
        End Function

        Private Shared Function Sai() As Roteiro.Passo
            ' Escape on the main screen is the final step of most tests and ends the dialog.
            Return Tela(Sub(f) Roteiro.Tecla(f, Keys.Escape))
        End Function

        Private Function Ler(ByVal sSql As String) As DataTable
            ' Each read opens and disposes its own Programa on store 52, after the screen's
            ' Programa has been disposed.
            Using oCn As New Programa(oBanco, Loja)
                Return oCn.Executar(sSql)
            End Using
        End Function

        <Fact>
        Public Sub PromocaoPorProdutoGravadaComDescontoNaLoja()
            ' Filled inside the grid step in row order, so the database checks can pair each
            ' discount with the row it was typed on.
            Dim aCodigos() As String = Nothing
            ' A second product of the same description and price, so the selection brings both.
            Abrir(Sub(p) p.Executar("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO) VALUES ('5200002', 'PROMO PRODUTO', '52') " &
                                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) " &
                                    "VALUES (@LOJA, '5200002', 10, 10, 50, 15, 1, 4, 'A')", "@LOJA", Loja),
                  NovaTabela("521").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           ' Both products carry the selection's description, so the grid shows
                           ' two rows.
                           Assert.Equal(2, Grade(f).Rows.Count)
                           aCodigos = Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Codigo").Value).Trim).ToArray
                           Cabecalho(f)
                           ' Each row's discount typed and Enter, the second row's after the grid moved to it.
                           Teclado.Tecla(f, "F4")
                           ' F4 enters the grid on a far column and scrolls it right. This check
                           ' relies on the 400-pixel width set in the Shown handler.
                           Assert.True(Grade(f).HorizontalScrollingOffset > 0)
                           Teclado.Digita(f, "50")
                           ' Return commits 50 on the first row and moves the grid down, so the 20
                           ' typed next lands on the second row.
                           Teclado.Tecla(f, "Return")
                           Teclado.Digita(f, "20")
                           Teclado.Tecla(f, "Return")
                           ' The two discounts sit in grid order before F12 saves them.
                           Assert.Equal({50D, 20D}, Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells("Desconto").Value)))
                           Teclado.Tecla(f, "F12")
                           ' Saved, and the screen still open, cleared for the next table. (Checked in this step: the
                           ' save's "Aguarde" notices stay on top, as Mono closes no form while a modal one has the focus.)
                           Assert.False(f.IsDisposed)
                           Assert.True(f.Visible)
                           Assert.Equal("", Roteiro.Controle(Of Control)(f, "Tabela1TextBox").Text)
                           Assert.True(Roteiro.Controle(Of Control)(f, "Tabela1TextBox").Enabled)
                           ' The grid out of navigation mode, so F4 on the next table enters it.
                           Assert.False(Grade(f).Enabled)
                           f.Close()
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes")}).ToArray)
            Dim dtPromo As DataTable = Ler("SELECT DSC_PROMOCAO, STATUS_PROMOCAO, FLAG_TABELA, FLAG_PROMOCAO, FLAG_SHARE, DTA_INIVAL, DTA_FIMVAL FROM TB_PROMOCAO WHERE COD_PROMOCAO = '521'")
            Dim dtProd As DataTable = Ler("SELECT COD_PRODUTO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '521'")
            Assert.Equal(1, dtPromo.Rows.Count)
            With dtPromo.Rows(0)
                Assert.Equal("SEMANA DO TESTE", .Item("DSC_PROMOCAO"))
                ' The four columns are joined into one string, so a mismatch shows them together.
                ' The letters are compared exactly as stored.
                Assert.Equal("A|P|D|L", String.Join("|", .Item("STATUS_PROMOCAO"), .Item("FLAG_TABELA"), .Item("FLAG_PROMOCAO"), .Item("FLAG_SHARE")))
                Assert.Equal(New Date(2024, 3, 1), CDate(.Item("DTA_INIVAL")).Date)
                Assert.Equal(New Date(2024, 3, 31), CDate(.Item("DTA_FIMVAL")).Date)
            End With
            ' Both rows saved with their discounts, without F5 marking them.
            Assert.Equal(2, dtProd.Rows.Count)
            ' DataTable.Select finds each saved row by the code captured from the grid. 50% and
            ' 20% off 15 give the final prices 7,50 and 12,00 checked on the next line.
            Assert.Equal({50D, 20D}, aCodigos.Select(Function(c) CDec(dtProd.Select("COD_PRODUTO = '" & c & "'")(0)("NRO_DESCONTO"))))
            Assert.Equal({7.5D, 12D}, aCodigos.Select(Function(c) CDec(dtProd.Select("COD_PRODUTO = '" & c & "'")(0)("VLR_FINAL"))))
            ' The first link row names store 52, since this run is single-store.
            Assert.Equal(Loja, Ler("SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '521'").Rows(0).Item(0))
        End Sub

        ''' <summary>
        ''' The Vigência typed through the display with a month that doesn't exist: refused once, the focus back in the box,
        ''' the date corrected there and the table saved with it.
        ''' </summary>
        <Fact>
        Public Sub VigenciaInvalidaRecusadaECorrigidaNaCaixa()
            Abrir(Nothing,
                  NovaTabela("530").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Texto(f, "Tabela2TextBox", "VIGENCIA")
                           ' Focus goes into the start box so that the keys typed next land there.
                           Roteiro.Controle(Of Control)(f, "InicioMaskedTextBox").Select()
                           ' The digits give day 31 of month 13, a month that doesn't exist. The
                           ' mask shows them with slashes, and Enter brings the "Data Inválida !"
                           ' notice.
                           Teclado.Digita(f, "31132024")
                           Teclado.Tecla(f, "Return")
                       End Sub),
                  Roteiro.Aviso("Data Inválida !"),
                  Tela(Sub(f)
                           Dim oInicio = Roteiro.Controle(Of Control)(f, "InicioMaskedTextBox")
                           ' The focus stays in the start box after the notice, and the invalid
                           ' text is kept.
                           Assert.Same(oInicio, f.ActiveControl)
                           Assert.Equal("31/13/2024", oInicio.Text)
                           ' The keyboard handed back to the window's active control, as a window manager does once the message is gone; the date typed over.
                           f.ActiveControl.Focus()
                           ' Home and then shift+End select the whole box, so the digits typed
                           ' next replace the old date.
                           Teclado.Tecla(f, "Home", "shift+End")
                           Teclado.Digita(f, "01032024")
                           Teclado.Tecla(f, "Return")
                           ' Enter on a valid start date moves the focus on to the end-date box.
                           Assert.Same(Roteiro.Controle(Of Control)(f, "FinalMaskedTextBox"), f.ActiveControl)
                           Teclado.Digita(f, "31032024")
                           ' F4 after the end date enters the grid, and the discount 50 goes to
                           ' its only row.
                           Teclado.Tecla(f, "F4")
                           Teclado.Digita(f, "50")
                           Teclado.Tecla(f, "Return", "F12")
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Dim dtPromo As DataTable = Ler("SELECT DTA_INIVAL, DTA_FIMVAL FROM TB_PROMOCAO WHERE COD_PROMOCAO = '530'")
            ' The corrected start date is what was saved, not the refused one.
            Assert.Equal(New Date(2024, 3, 1), CDate(dtPromo.Rows(0).Item("DTA_INIVAL")).Date)
            Assert.Equal(New Date(2024, 3, 31), CDate(dtPromo.Rows(0).Item("DTA_FIMVAL")).Date)
            Assert.Equal(50D, CDec(Ler("SELECT NRO_DESCONTO FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '530'").Rows(0).Item(0)))
        End Sub

        ''' <summary>An inactive table loaded and activated with the Ativa button: the status changes in the database and the act is logged.</summary>
        <Fact>
        Public Sub TabelaInativaAtivadaPeloBotao()
            Abrir(Sub(p) Existente(p, "E"),
                  Carrega().Concat({
                  Tela(Sub(f)
                           ' The loaded 'E' table is labelled EXCLUIDA, and its product shows the
                           ' seeded 20% discount.
                           Assert.Equal("EXCLUIDA", Roteiro.Controle(Of Control)(f, "StatusLabel").Text)
                           Assert.Equal(20D, CDec(Grade(f).Rows(0).Cells("Desconto").Value))
                           ' The button flips the label to ATIVA.
                           Clica(f, "AtivaButton")
                           Assert.Equal("ATIVA", Roteiro.Controle(Of Control)(f, "StatusLabel").Text)
                           ' F9 abandons the screen's changes, which the next step confirms. The
                           ' status check below still finds 'A', so the button writes the status
                           ' without waiting for F12.
                           Roteiro.Tecla(f, Keys.F9)
                       End Sub),
                  Roteiro.Aviso("Confirma Abandono das Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Assert.Equal("A", Ler("SELECT STATUS_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = '522'").Rows(0).Item(0))
            ' Exactly one log row with this text exists for table 522.
            Assert.Equal(1, Ler("SELECT COD_RELACIONADO FROM TB_OCORRENCIA WHERE COD_RELACIONADO = '522' AND DSC_OCORRENCIA = 'Usuário Ativou Tabela 522'").Rows.Count)
        End Sub

        ''' <summary>On a multi-store system a table for some stores: the stores ticked on the store picker are linked to it.</summary>
        <Fact>
        Public Sub PromocaoDasLojasEscolhidas()
            Abrir(Sub(p)
                      ' The multi-store setting is appended to Dados.cfg in the current folder,
                      ' and a second store, 53, is added if it is absent.
                      IO.File.AppendAllText(IO.Path.Combine(CurDir(), "Dados.cfg"), "Multiloja=S" & vbCrLf)
                      p.Executar("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '53') INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('53', 'OUTRA', 'F', 'SP')")
                  End Sub,
                  NovaTabela("529").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Roteiro.Tecla(f, Keys.F4)
                           ' The discount 10 is set straight on the current cell that F4 entered.
                           ' F5 and Enter then follow on the form and on the grid.
                           Grade(f).CurrentCell.Value = 10D
                           Roteiro.Tecla(f, Keys.F5)
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                           ' The store radio button opens FormLoja, which the next step handles.
                           Clica(f, "LojaRadioButton")
                       End Sub),
                  Roteiro.Na(Of FormLoja)(Sub(f)
                                              For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "LojasDataGridView").Rows
                                                  ' Ticks only the rows whose trimmed store code is 52
                                                  ' or 53, and unticks every other row.
                                                  oLinha.Cells("check").Value = {"52", "53"}.Contains(oLinha.Cells("cod_loja").Value.ToString.Trim)
                                              Next
                                              ' F12 on the store picker returns the ticked stores
                                              ' to the promotion screen.
                                              Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                          End Sub),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Assert.Equal("L", Ler("SELECT FLAG_SHARE FROM TB_PROMOCAO WHERE COD_PROMOCAO = '529'").Rows(0).Item(0))
            ' Both ticked stores are linked to the table, read back in code order.
            Assert.Equal({"52", "53"}, Ler("SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '529' ORDER BY COD_LOJA").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        End Sub

        ''' <summary>A table by product line: the line picked by its description, its discount typed on the grid.</summary>
        <Fact>
        Public Sub PromocaoPorLinhaGravaODescontoDaLinha()
            Abrir(Sub(p) p.Executar("IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '52') INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('52', 'LINHA PROMO')"),
                  NovaTabela("523").Concat({
                  Roteiro.Na(Of FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Clica(f, "LinhaRadioButton")
                           ' The line radio button rebuilds the grid for lines: its second column
                           ' is now named Linha.
                           Assert.Equal("Linha", Grade(f).Columns(1).Name)
                           Texto(f, "DescricaoTextBox", "LINHA PR")
                           ' A partial description and Enter open FormbrowsePrd, and the next
                           ' step's Enter picks its current row.
                           Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "DescricaoTextBox"), Keys.Enter)
                       End Sub),
                  Roteiro.Na(Of FormbrowsePrd)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                  Tela(Sub(f)
                           Assert.Equal("52", Grade(f).Rows(0).Cells(0).Value)
                           Grade(f).CurrentCell = Grade(f).Rows(0).Cells(2)
                           Grade(f).CurrentCell.Value = 12D
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Assert.Equal("L", Ler("SELECT FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO = '523'").Rows(0).Item(0))
            Dim dtLinha As DataTable = Ler("SELECT COD_LINHA_PRODUTO, NRO_DESCONTO, STATUS_PRODUTO FROM TB_PROMO_LINHA WHERE COD_PROMOCAO = '523'")
            ' Exactly one line row for the table, carrying the line code and the discount typed.
            Assert.Equal(1, dtLinha.Rows.Count)
            Assert.Equal("52", dtLinha.Rows(0).Item("COD_LINHA_PRODUTO"))
            Assert.Equal(12D, CDec(dtLinha.Rows(0).Item("NRO_DESCONTO")))
        End Sub

        ''' <summary>A quantity table: buy 3 pay 2 gives a third off, and the rule is kept with the product.</summary>
        <Fact>
        Public Sub PromocaoPorQuantidadeLevaTresPagaDois()
            Abrir(Nothing,
                  NovaTabela("524").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Clica(f, "QtdRadionButton")
                           ' QtdRadionButton is spelled as on the form. Choosing it makes the
                           ' Compre column visible.
                           Assert.True(Grade(f).Columns("Compre").Visible)
                           Roteiro.Tecla(f, Keys.F4)
                           Grade(f).CurrentCell = Grade(f).Rows(0).Cells("Compre")
                           Grade(f).Rows(0).Cells("Compre").Value = 3
                           ' Buy 3, pay 2 on the sale price 15: the unit final is 15 × 2 / 3 = 10,
                           ' and Final_visual is 3 × 10 = 30, checked after Enter commits.
                           Grade(f).Rows(0).Cells("Pague").Value = 2
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                           Assert.Equal(10D, CDec(Grade(f).Rows(0).Cells("Final").Value))
                           Assert.Equal(30D, CDec(Grade(f).Rows(0).Cells("Final_visual").Value))
                           Roteiro.Tecla(f, Keys.F5)
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Dim dtPromo As DataTable = Ler("SELECT FLAG_TABELA, FLAG_IDENTIFICA FROM TB_PROMOCAO WHERE COD_PROMOCAO = '524'")
            Assert.Equal("Q|N", String.Join("|", dtPromo.Rows(0).Item(0), dtPromo.Rows(0).Item(1)))
            Dim dtProd As DataTable = Ler("SELECT QTD_COMPRE, QTD_PAGUE, NRO_DESCONTO, VLR_FINAL FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '524'")
            Assert.Equal(1, dtProd.Rows.Count)
            Assert.Equal("3|2", String.Join("|", CInt(dtProd.Rows(0).Item(0)), CInt(dtProd.Rows(0).Item(1))))
            ' The saved discount is 1 − 2/3 = 33,33%, kept to two places, beside the final price
            ' 10.
            Assert.Equal(33.33D, CDec(dtProd.Rows(0).Item("NRO_DESCONTO")))
            Assert.Equal(10D, CDec(dtProd.Rows(0).Item("VLR_FINAL")))
        End Sub

        ''' <summary>A quantity table with a discount typed over the rule: buy 2 at 10% off keeps the unit price, 13,50, and the total of the two, 27,00.</summary>
        <Fact>
        Public Sub PromocaoPorQuantidadeComDescontoDigitado()
            Abrir(Nothing,
                  NovaTabela("531").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Clica(f, "QtdRadionButton")
                           ' F4 enters the grid on the total: three columns back is Compre, 2 typed there (Pague stays 1),
                           ' then the discount two columns on.
                           Teclado.Tecla(f, "F4", "Left", "Left", "Left")
                           ' Column 8 is Compre in the quantity layout, three columns left of
                           ' where F4 lands.
                           Assert.Equal(8, Grade(f).CurrentCell.ColumnIndex)
                           Teclado.Digita(f, "2")
                           Teclado.Tecla(f, "Return", "Right", "Right")
                           ' Column 10, two to the right of Compre, holds the discount.
                           Assert.Equal(10, Grade(f).CurrentCell.ColumnIndex)
                           Teclado.Digita(f, "10")
                           Teclado.Tecla(f, "Return")
                           ' 10% off 15 gives the unit price 13,50, and Final_visual is Compre 2 ×
                           ' 13,50 = 27.
                           Assert.Equal(13.5D, CDec(Grade(f).Rows(0).Cells("Final").Value))
                           Assert.Equal(27D, CDec(Grade(f).Rows(0).Cells("Final_visual").Value))
                           Teclado.Tecla(f, "F12")
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Dim dtProd As DataTable = Ler("SELECT QTD_COMPRE, QTD_PAGUE, NRO_DESCONTO, VLR_FINAL FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '531'")
            Assert.Equal(1, dtProd.Rows.Count)
            ' Pague stays 1, since nothing was typed in it.
            Assert.Equal("2|1", String.Join("|", CInt(dtProd.Rows(0).Item(0)), CInt(dtProd.Rows(0).Item(1))))
            Assert.Equal(10D, CDec(dtProd.Rows(0).Item("NRO_DESCONTO")))
            Assert.Equal(13.5D, CDec(dtProd.Rows(0).Item("VLR_FINAL")))
        End Sub

        ''' <summary>
        ''' The e-commerce price (014's active platforms): a table for the store's NAPP channel at final price, with a
        ''' surcharge over every product; it is kept with the channel's code even above the sale price.
        ''' </summary>
        <Fact>
        Public Sub PrecoDoECommerceComAcrescimo()
            ' The channel code comes from the enum's description. It is used both for the config
            ' row and for the COD_ECOMMERCE checked at the end.
            Dim sCanal As String = Auxiliares.Publicas.EnumDescription(Auxiliares.Publicas.enumeCommerce.NAPP)
            ' Replaces the store's channel configuration with one active row, so the combo lists
            ' that channel.
            Abrir(Sub(p) p.Executar("DELETE FROM TB_ECOMMERCE_CONFIG WHERE COD_LOJA = @LOJA " &
                                    "INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES (@COD, 'NAPP', 'A', @LOJA, GETDATE())",
                                    "@LOJA", Loja, "@COD", sCanal),
                  NovaTabela("525").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Clica(f, "PrecoFinalRadioButton")
                           Dim oCanal = Roteiro.Controle(Of ComboBox)(f, "ComboBoxeCommerce")
                           Assert.Equal({"", "TODOS", "NAPP"}, oCanal.Items.Cast(Of String))
                           oCanal.SelectedIndex = 2
                           ' Setting SelectedIndex in code doesn't raise SelectionChangeCommitted,
                           ' which WinForms raises only for a user's choice. So the protected
                           ' OnSelectionChangeCommitted is invoked through reflection.
                           GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oCanal, {EventArgs.Empty})
                           Texto(f, "TextBoxECAcrescimo", "10")
                           ' Enter on the surcharge box asks the question that the next step
                           ' answers Yes.
                           Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "TextBoxECAcrescimo"), Keys.Enter)
                       End Sub),
                  Roteiro.Aviso("Acrescentar +10,00% no Valor Final de TODOS Produtos Marcados ?", "Yes"),
                  Tela(Sub(f)
                           ' 15 plus 10% gives 16,50, above the sale price, while the Desconto
                           ' column shows 10.
                           Assert.Equal(16.5D, CDec(Grade(f).Rows(0).Cells("Final").Value))
                           Assert.Equal(10D, CDec(Grade(f).Rows(0).Cells("Desconto").Value))
                           Roteiro.Tecla(f, Keys.F4)
                           Roteiro.Tecla(f, Keys.F5)
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Dim dtPromo As DataTable = Ler("SELECT FLAG_PROMOCAO, FLAG_ECOMMERCE, COD_ECOMMERCE FROM TB_PROMOCAO WHERE COD_PROMOCAO = '525'")
            ' The promotion flag, the e-commerce flag and the channel code, joined and compared as
            ' stored.
            Assert.Equal("F|S|" & sCanal, String.Join("|", dtPromo.Rows(0).Item(0), dtPromo.Rows(0).Item(1), dtPromo.Rows(0).Item(2)))
            Assert.Equal(16.5D, CDec(Ler("SELECT VLR_FINAL FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = '525'").Rows(0).Item(0)))
        End Sub

        ''' <summary>F7 on a loaded table: the text file of its prices, then the promotion list (PRE103) shown to print.</summary>
        <Fact>
        Public Sub ImpressaoArquivoTextoEListaDePromocao()
            ' Both strings are filled by steps during the run and checked once the dialog is gone.
            Dim sArquivo As String = Nothing
            Dim sLista As String = Nothing
            Abrir(Sub(p) Existente(p, "A"),
                  Carrega().Concat({
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F7)),
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "RelDataGridView"), Keys.Enter)),
                  Roteiro.Aviso("Gerado com Sucesso !"),
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f)
                                                             ' Read right after the "Gerado com Sucesso !"
                                                             ' notice. The file lies in Promo under the current
                                                             ' folder and is named after the table's description.
                                                             sArquivo = IO.File.ReadAllText(IO.Path.Combine(CurDir(), "Promo", "QUINZENA.TXT"))
                                                             Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "RelDataGridView")
                                                             ' Row 1 of the print menu leads to the list, while
                                                             ' row 0, the current row before, made the text file.
                                                             oGrade.CurrentCell = oGrade.Rows(1).Cells(0)
                                                             Roteiro.Tecla(oGrade, Keys.Enter)
                                                         End Sub),
                  New Roteiro.Passo With {.Quando = Function(f) f.Name = "FormRelatorio",
                                          .Faz = Sub(f)
                                                     ' The report form is matched by its Name rather than
                                                     ' its type. Its text is kept, and F9 leaves it.
                                                     sLista = Roteiro.Controle(Of Control)(f, "RelatorioTextBox").Text
                                                     Roteiro.Tecla(f, Keys.F9)
                                                 End Sub},
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "RelDataGridView"), Keys.Escape)),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Confirma Abandono das Alterações ?", "Yes"),
                  Sai()}).ToArray)
            ' The file's lines are split on CRLF, keeping any empty ones so the indexes below stay
            ' fixed.
            Dim aLinhas = sArquivo.Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal("Tabela QUINZENA De 01/03/2024 Ate 15/03/2024", aLinhas(0))
            Assert.Equal(Produto.PadRight(14) & " " & "PROMO PRODUTO".PadRight(35) & " " & "15,00".PadLeft(10) & " " & "12,00".PadLeft(10), aLinhas(3))
            Assert.Contains(">PRE103<", sLista)
            Assert.Contains("522-QUINZENA", sLista)
            Assert.Contains("Validade: 15/03/2024", sLista)
            ' The list's product line adds the discount 20,00 between the sale and final prices,
            ' in the same widths.
            Assert.Contains(Produto.PadRight(14) & " " & "PROMO PRODUTO".PadRight(35) & " " & "15,00".PadLeft(10) & " " & "20,00".PadLeft(10) & " " & "12,00".PadLeft(10), sLista)
        End Sub

        ''' <summary>The promotion list asked for first, before any text file of prices: it makes the folder it writes in.</summary>
        <Fact>
        Public Sub ListaDePromocaoSemArquivoAntes()
            Dim sLista As String = Nothing
            Abrir(Sub(p) Existente(p, "A"),
                  Carrega().Concat({
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F7)),
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f)
                                                             Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "RelDataGridView")
                                                             ' Row 1 is chosen straight away, with no text file
                                                             ' made first in this run.
                                                             oGrade.CurrentCell = oGrade.Rows(1).Cells(0)
                                                             Roteiro.Tecla(oGrade, Keys.Enter)
                                                         End Sub),
                  New Roteiro.Passo With {.Quando = Function(f) f.Name = "FormRelatorio",
                                          .Faz = Sub(f)
                                                     sLista = Roteiro.Controle(Of Control)(f, "RelatorioTextBox").Text
                                                     Roteiro.Tecla(f, Keys.F9)
                                                 End Sub},
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "RelDataGridView"), Keys.Escape)),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Confirma Abandono das Alterações ?", "Yes"),
                  Sai()}).ToArray)
            Assert.Contains("522-QUINZENA", sLista)
        End Sub

        ''' <summary>F12 checks the validity dates, then that the table has products: neither case writes the table.</summary>
        <Fact>
        Public Sub SemDataOuSemProdutoNadaEGravado()
            Abrir(Nothing,
                  NovaTabela("526").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Texto(f, "Tabela2TextBox", "SEM DATA")
                           ' Only the description is filled, so after the confirmation F12 stops
                           ' at the start-date notice.
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Roteiro.Aviso("Verifique a Data Inicial da Promoção !"),
                  Tela(Sub(f)
                           Texto(f, "InicioMaskedTextBox", "01/03/2024")
                           ' With a start date but no end date, the end-date notice comes next.
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Roteiro.Aviso("Verifique a Data Final da Promoção !"),
                  Sai()}).ToArray)
            ' A second run for the no-product case. Abrir reseeds the tables and resets the shared
            ' failure again.
            Abrir(Nothing,
                  NovaTabela("527").Concat({
                  Roteiro.Na(Of FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Roteiro.Aviso("Necessário Informar Produto da Promoção!"),
                  Sai()}).ToArray)
            ' Neither table code was written by either run.
            Assert.Equal(0, Ler("SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO IN ('526', '527')").Rows.Count)
        End Sub

        ''' <summary>The grid's rules: a final price above the sale price and a quantity rule paying more than it takes are refused.</summary>
        <Fact>
        Public Sub FinalAcimaDaVendaECompreMenorQuePagueSaoRecusados()
            Abrir(Nothing,
                  NovaTabela("528").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Clica(f, "PrecoFinalRadioButton")
                           Roteiro.Tecla(f, Keys.F4)
                           ' With the final-price option chosen, F4 lands in column 11.
                           Assert.Equal(11, Grade(f).CurrentCell.ColumnIndex)
                           ' 20 is above the sale price 15, so it is refused. The row goes back to
                           ' final 15 and no discount.
                           Grade(f).CurrentCell.Value = 20D
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                       End Sub),
                  Roteiro.Aviso("Valor Final Maior que Valor de Venda !"),
                  Tela(Sub(f)
                           Assert.Equal(15D, CDec(Grade(f).Rows(0).Cells("Final").Value))
                           Assert.Equal(0D, CDec(Grade(f).Rows(0).Cells("Desconto").Value))
                           Clica(f, "QtdRadionButton")
                           Grade(f).CurrentCell = Grade(f).Rows(0).Cells("Compre")
                           ' Compre is left as it was while Pague becomes 2, so Compre ends up
                           ' less than Pague.
                           Grade(f).Rows(0).Cells("Pague").Value = 2
                           Roteiro.Tecla(Grade(f), Keys.Enter)
                       End Sub),
                  Roteiro.Aviso("Valor Compre Menor que Valor Pague Verifique !"),
                  Tela(Sub(f) Assert.Equal(0D, CDec(Grade(f).Rows(0).Cells("Desconto").Value))),
                  Sai()}).ToArray)
        End Sub

        ''' <summary>A quantity table whose Compre was left at 0: a total typed and the cell left is kept, with no error.</summary>
        <Fact>
        Public Sub PromocaoPorQuantidadeTotalComCompreZero()
            Abrir(Nothing,
                  NovaTabela("532").Concat({
                  Selecao(),
                  Tela(Sub(f)
                           Cabecalho(f)
                           Clica(f, "QtdRadionButton")
                           Roteiro.Tecla(f, Keys.F4)
                           ' Column 11 again, the total column in the quantity layout.
                           Assert.Equal(11, Grade(f).CurrentCell.ColumnIndex)
                           Grade(f).Rows(0).Cells("Compre").Value = 0
                           Grade(f).CurrentCell.Value = 20D
                           ' Compre 0 and a total of 20 are set on the cells, and moving the
                           ' current cell to Desconto leaves the edited cell.
                           Grade(f).CurrentCell = Grade(f).Rows(0).Cells("Desconto")
                           ' The total stays at 20. No notice step is listed, so the run expects
                           ' none.
                           Assert.Equal(20D, CDec(Grade(f).Rows(0).Cells("Final_visual").Value))
                       End Sub),
                  Sai()}).ToArray)
        End Sub

        ''' <summary>A new table whose selection was left empty: F3's Seleção brings the product picked there into the grid.</summary>
        <Fact>
        Public Sub SelecaoDoF3NaTabelaNovaSemProdutos()
            Dim sCodigo As String = Nothing
            Abrir(Nothing,
                  NovaTabela("533").Concat({
                  Roteiro.Na(Of FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F3)),
                  Roteiro.Aviso("Incluir Produtos!", "Yes"),
                  Selecao(),
                  Tela(Sub(f)
                           ' The grid's first row now holds the seeded product, and the form is
                           ' closed right after.
                           sCodigo = CStr(Grade(f).Rows(0).Cells("Codigo").Value).Trim
                           f.Close()
                       End Sub)}).ToArray)
            Assert.Equal(Produto, sCodigo)
        End Sub

        ''' <summary>A key typed on the print menu opens no editing box in its grid: Enter after it still makes the text file.</summary>
        <Fact>
        Public Sub TeclaNoMenuDeImpressaoNaoEditaAGrade()
            Dim sItem As String = Nothing
            Abrir(Sub(p) Existente(p, "A"),
                  Carrega().Concat({
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F7)),
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f)
                                                             ' A letter typed on the print menu, then Return: the
                                                             ' notice that follows shows the text file was still
                                                             ' made.
                                                             Teclado.Digita(f, "x")
                                                             Teclado.Tecla(f, "Return")
                                                         End Sub),
                  Roteiro.Aviso("Gerado com Sucesso !"),
                  Roteiro.Na(Of FormPrm001.FormPromoImp)(Sub(f)
                                                             ' Row 0 still reads "Arquivo Texto", unchanged by
                                                             ' the letter typed.
                                                             sItem = CStr(Roteiro.Controle(Of DataGridView)(f, "RelDataGridView").Rows(0).Cells(0).Value)
                                                             Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "RelDataGridView"), Keys.Escape)
                                                         End Sub),
                  Tela(Sub(f) f.Close())}).ToArray)
            Assert.Equal("Arquivo Texto", sItem)
        End Sub

    End Class

End Namespace
