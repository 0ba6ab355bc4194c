' Drives the selection-pattern form end to end. Each test calls Abrir, which empties the pattern
' tables, seeds an optional pattern with two product lines and shows the form modally. While the
' form is open, Roteiro.Durante plays a list of steps in order: Lista steps act on the pattern
' list that opens first, Tela steps act on the main form, and Aviso steps name the message
' expected at that point. Values read from the screen are captured into locals inside the steps,
' because the controls are gone once the dialog closes. The database check runs after the dialog
' closes, on the same Programa.
Imports Padrao_Selecao
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P067

    ''' <summary>
    ''' The selection patterns screen as Produto opens it (FormPped01): the pattern list it opens
    ''' first (FormPesquisa), then the header and line rules saved in TB_PADRAO_SELECAO and
    ''' TB_LINHA_PADRAO of the stand-in.
    ''' </summary>
    Public Class PadraoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' One fixture instance is shared by every test in the class, so the tables carry over
        ''' between tests; Abrir's deletes give each test an empty start.
        ''' </summary>
        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Opens the screen for store 1 with the patterns emptied and, when sPadrao is given, that pattern with two lines.</summary>
        Private Function Abrir(ByVal sPadrao As String, ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa)) As FormPped01
            ' Created outside the Using block, so the form can still be returned after the
            ' Programa is disposed.
            Dim oForm As New FormPped01
            Using oPrograma As New Programa(oBanco, "1")
                ' Lines are deleted before headers, and the two product lines are inserted only
                ' when missing, so repeated runs never duplicate them. Linha later picks a line by
                ' description, such as DERMO for code 67.
                oPrograma.Executar("DELETE FROM TB_LINHA_PADRAO DELETE FROM TB_PADRAO_SELECAO " &
                                   "IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '67') " &
                                   "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('67', 'DERMO') " &
                                   "IF NOT EXISTS (SELECT 1 FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '68') " &
                                   "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('68', 'HIGIENE')")
                ' An empty code seeds nothing, so the list opens with no patterns, as
                ' PadraoCriadoComSuaLinha needs.
                If sPadrao <> String.Empty Then
                    oPrograma.Executar("INSERT INTO TB_PADRAO_SELECAO (COD_SELECAO, DSC_SELECAO, FLAG_STATUS, COD_LOJA) VALUES (@SEL, 'PADRAO ' + @SEL, 'A', '1') " &
                                       "INSERT INTO TB_LINHA_PADRAO (COD_SELECAO, COD_LINHA_PRODUTO, NRO_DIAS, CURVA_ABCQ, QTA_ESTOQUE_DE, QTA_ESTOQUE_ATE, COD_LOJA) " &
                                       "VALUES (@SEL, '67', 30, 'A', 0, 10, '1') " &
                                       "INSERT INTO TB_LINHA_PADRAO (COD_SELECAO, COD_LINHA_PRODUTO, NRO_DIAS, CURVA_ABCQ, QTA_ESTOQUE_DE, QTA_ESTOQUE_ATE, COD_LOJA) " &
                                       "VALUES (@SEL, '68', 15, 'B', 1, 5, '1')", "@SEL", sPadrao)
                End If
                ' ShowDialog blocks, and Durante runs the steps against the open windows in the
                ' order given.
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                ' Runs after the dialog has closed but before the Using block disposes the
                ' Programa, so p can still query the tables.
                verificar(oPrograma)
            End Using
            Return oForm
        End Function

        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of FormPped01)(acao)
        End Function

        ''' <summary>The pattern list: Enter picks the current row, Esc leaves without one.</summary>
        Private Shared Function Lista(ByVal eTecla As Keys) As Roteiro.Passo
            ' The key goes to the list's grid, not to the form, so Enter selects the grid's
            ' current row.
            Return Roteiro.Na(Of FormPesquisa)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "PadraoDataGridView"), eTecla))
        End Function

        ''' <summary>
        ''' Fills one line entry with fixed values (30 days, curve A, stock 0 to 10), so two calls
        ''' with the same line description repeat line, curve and days exactly.
        ''' </summary>
        Private Shared Sub Linha(ByVal oForm As Form, ByVal sLinha As String)
            For Each aCampo In {({"DiasTextBox", "30"}), ({"LinhaComboBox", sLinha}), ({"CurvaTextBox", "A"}), ({"EstoquedeTextBox", "0"}), ({"EstoqueateTextBox", "10"})}
                Roteiro.Controle(Of Control)(oForm, aCampo(0)).Text = aCampo(1)
            Next
            ' Enter on the last field checks the entry and enables F12, as typing does.
            Roteiro.Tecla(Roteiro.Controle(Of Control)(oForm, "EstoqueateTextBox"), Keys.Enter)
            ' After one call the main grid holds one row, as PadraoCriadoComSuaLinha counts.
            Roteiro.Tecla(oForm, Keys.F12)
        End Sub

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(oForm, "SelecaoDataGridView")
        End Function

        ''' <summary>
        ''' Esc on the list leaves a blank form for a new code; after F9 closes it, the header and
        ''' its single line must be in the tables.
        ''' </summary>
        <Fact>
        Public Sub PadraoCriadoComSuaLinha()
            Dim iLinhas As Integer
            Abrir("", {Lista(Keys.Escape),
                       Tela(Sub(f)
                                Roteiro.Controle(Of Control)(f, "TipoTextBox").Text = "P1"
                                Roteiro.Controle(Of Control)(f, "DescricaoTextBox").Text = "PADRAO UM"
                                Linha(f, "DERMO")
                                ' Read before F9, while the grid still exists; one Linha call
                                ' should give one row.
                                iLinhas = Grade(f).Rows.Count
                                Roteiro.Tecla(f, Keys.F9)
                            End Sub)},
                  Sub(p)
                      ' Rows(0) throws when nothing was saved, so a missing header fails here.
                      With p.Executar("SELECT DSC_SELECAO, FLAG_STATUS, COD_LOJA FROM TB_PADRAO_SELECAO WHERE COD_SELECAO = 'P1'").Rows(0)
                          Assert.Equal("PADRAO UM", .Item("DSC_SELECAO"))
                          Assert.Equal("A", .Item("FLAG_STATUS"))
                          Assert.Equal("1", .Item("COD_LOJA"))
                      End With
                      With p.Executar("SELECT COD_LINHA_PRODUTO, NRO_DIAS, CURVA_ABCQ, QTA_ESTOQUE_ATE, COD_FABRICANTE FROM TB_LINHA_PADRAO WHERE COD_SELECAO = 'P1' AND COD_LOJA = '1'").Rows(0)
                          Assert.Equal("67", .Item("COD_LINHA_PRODUTO"))
                          Assert.Equal(30, CInt(.Item("NRO_DIAS")))
                          Assert.Equal("A", .Item("CURVA_ABCQ"))
                          Assert.Equal(10D, CDec(.Item("QTA_ESTOQUE_ATE")))
                          ' Linha sets no maker, so the saved line must keep COD_FABRICANTE null.
                          Assert.True(IsDBNull(.Item("COD_FABRICANTE")))
                      End With
                  End Sub)
            Assert.Equal(1, iLinhas)
        End Sub

        <Fact>
        Public Sub PadraoEscolhidoNaListaTrazSuasLinhas()
            ' Collects code, status and each grid row as Linha/Curva/Dias, joined by ";", into one
            ' string so a single assert compares the whole screen.
            Dim sTela As String = Nothing
            ' Abrir left P2 as the only pattern, so Enter on the list's current row picks it.
            Abrir("P2", {Lista(Keys.Enter),
                         Tela(Sub(f)
                                  Dim oGrade = Grade(f)
                                  sTela = Roteiro.Controle(Of Control)(f, "TipoTextBox").Text & "|" & Roteiro.Controle(Of Control)(f, "StatusLabel").Text & "|" &
                                          String.Join(";", oGrade.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Linha").Value & "/" & r.Cells("Curva").Value & "/" & r.Cells("Dias").Value))
                                  Roteiro.Tecla(f, Keys.F9)
                              End Sub)},
                  Sub(p)
                  End Sub)
            Assert.Equal("P2|ATIVO|DERMO/A/30;HIGIENE/B/15", sTela)
        End Sub

        ''' <summary>F6 marks the pattern deleted (E) and F10 brings it back; F6 on a deleted pattern removes it.</summary>
        <Fact>
        Public Sub ExclusaoMarcaReativaEApaga()
            ' Three readings are expected: after the first F6, after F10, and on the blank form
            ' shown after the removal.
            Dim aStatus As New List(Of String)
            Dim oStatus As Action(Of Form) = Sub(f) aStatus.Add(Roteiro.Controle(Of Control)(f, "StatusLabel").Text)
            ' The first F6 and its confirmation mark P3 as EXCLUIDO and F10 reactivates it. The
            ' next F6 marks it again, and the F6 after that, answered Yes, deletes it and reopens
            ' the list. Esc then leaves a blank form whose status reads ATIVO.
            Abrir("P3", {Lista(Keys.Enter),
                         Tela(Sub(f) Roteiro.Tecla(f, Keys.F6)),
                         Roteiro.Aviso("Confirma Exclusão", "Padrão Seleção"),
                         Tela(Sub(f)
                                  oStatus(f)
                                  Roteiro.Tecla(f, Keys.F10)
                                  oStatus(f)
                                  Roteiro.Tecla(f, Keys.F6)
                              End Sub),
                         Roteiro.Aviso("Confirma Exclusão", "Padrão Seleção"),
                         Tela(Sub(f) Roteiro.Tecla(f, Keys.F6)),
                         Roteiro.Aviso("Exclui o Padrão de Seleção", "Yes"),
                         Lista(Keys.Escape),
                         Tela(Sub(f)
                                  oStatus(f)
                                  Roteiro.Tecla(f, Keys.F9)
                              End Sub)},
                  Sub(p) Assert.Equal(0, p.Executar("SELECT COD_SELECAO FROM TB_PADRAO_SELECAO WHERE COD_SELECAO = 'P3'").Rows.Count))
            Assert.Equal({"EXCLUIDO", "ATIVO", "ATIVO"}, aStatus)
        End Sub

        ''' <summary>A code already used is told as the code is left; F12 without a line asks for one; the same line, curve and days twice is refused.</summary>
        <Fact>
        Public Sub CodigoUsadoLinhaFaltandoOuRepetidaNaoGrava()
            ' P5 is seeded so typing P5 and pressing Enter hits the used-code message. P4 then
            ' gets one line while the repeated one is refused, so the table ends with one P4 line
            ' beside P5's two seeded lines.
            Abrir("P5", {Lista(Keys.Escape),
                         Tela(Sub(f)
                                  Dim oTipo = Roteiro.Controle(Of Control)(f, "TipoTextBox")
                                  oTipo.Text = "P5"
                                  Roteiro.Tecla(oTipo, Keys.Enter)
                                  oTipo.Text = "P4"
                                  Roteiro.Controle(Of Control)(f, "DescricaoTextBox").Text = "PADRAO QUATRO"
                                  ' F12 with no line chosen raises the "Selecione Uma Linha"
                                  ' message right after the used-code one.
                                  Roteiro.Tecla(f, Keys.F12)
                              End Sub),
                         Roteiro.Aviso("Código já Ultilizado"),
                         Roteiro.Aviso("Selecione Uma Linha"),
                         Tela(Sub(f)
                                  Linha(f, "DERMO")
                                  ' Same line, curve and days as the entry just added, so this one
                                  ' is refused with "Já Cadastrada".
                                  Linha(f, "DERMO")
                              End Sub),
                         Roteiro.Aviso("Já Cadastrada"),
                         Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p) Assert.Equal({"P4", "P5", "P5"}, p.Executar("SELECT COD_SELECAO FROM TB_LINHA_PADRAO ORDER BY COD_SELECAO").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))))
        End Sub

    End Class

End Namespace
