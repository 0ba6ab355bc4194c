Imports System.IO
Imports TerminalFiscal
Imports Tests.P074
Imports Xunit

Namespace P080

    ''' <summary>
    ''' The terminal register (FormImp001, ShowDialog, as the Operação menu's Terminais opens it) on
    ''' store 0001 of the stand-in: a new terminal saved, one picked (F3) and deleted (F8), and a
    ''' terminal's fiscal printer settings changed through Menu Fiscal / Impressora and saved.
    ''' </summary>
    Public Class TerminalTests
        Implements IClassFixture(Of P021Banco.StandIn)

        Private ReadOnly oBanco As P021Banco.StandIn

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
        End Sub

        Private Sub Abrir(ByVal preparar As Action(Of P042.Loja), ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of P042.Loja))
            Using oLoja As New P042.Loja(oBanco)
                oLoja.Executa("DELETE FROM TB_TERMINAL WHERE COD_LOJA = '0001' DELETE FROM TB_IMPRESSORAS_FISCAL WHERE COD_LOJA = '0001'")
                preparar(oLoja)
                Using oForm As New FormImp001
                    Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
                End Using
                verificar(oLoja)
            End Using
        End Sub

        Private Shared Function Texto(ByVal oForm As Form, ByVal sNome As String) As TextBox
            Return Roteiro.Controle(Of TextBox)(oForm, sNome)
        End Function

        ''' <summary>
        ''' A store with no terminal: the screen opens for a new one; number and description typed and
        ''' F12 save it, and the screen turns to editing it (F9 then leaves with nothing pending).
        ''' The typing waits until the screen is shown: its Load pumps messages (VerDadosInicial) while the
        ''' number box is still enabled, before the screen enters new-record mode.
        ''' </summary>
        <Fact>
        Public Sub TerminalNovoGravado()
            Abrir(Sub(oLoja)
                  End Sub,
                  {New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Roteiro.Mostrada(f) AndAlso Texto(f, "TerminalTextBox").Enabled,
                                           .Faz = Sub(f)
                                                      Texto(f, "TerminalTextBox").Text = "01"
                                                      Texto(f, "DescricaoTextBox").Text = "CAIXA 1"
                                                      Roteiro.Tecla(f, Keys.F12)
                                                  End Sub},
                   New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Not Texto(f, "TerminalTextBox").Enabled,
                                           .Faz = Sub(f) Roteiro.Tecla(f, Keys.F9)}},
                  Sub(oLoja)
                      With oLoja.Ler("SELECT DSC_TERMINAL, FLG_IDENTIFICACAO FROM TB_TERMINAL WHERE COD_LOJA = '0001' AND COD_TERMINAL = '01'")
                          Assert.Equal(1, .Rows.Count)
                          Assert.Equal("CAIXA 1", .Rows(0)("DSC_TERMINAL"))
                          Assert.Equal("N", .Rows(0)("FLG_IDENTIFICACAO"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>
        ''' A new terminal without its description: F12 asks for it and the screen stays a new one, its
        ''' number still open; F9 with the abandon answered No keeps the typed terminal on the screen,
        ''' and with the description typed F12 saves it.
        ''' </summary>
        <Fact>
        Public Sub TerminalNovoIncompletoFicaNaTela()
            Dim oNovo As Func(Of Form, Boolean) = Function(f) TypeOf f Is FormImp001 AndAlso Roteiro.Mostrada(f) AndAlso Texto(f, "TerminalTextBox").Enabled
            Abrir(Sub(oLoja)
                  End Sub,
                  {New Roteiro.Passo With {.Quando = oNovo,
                                           .Faz = Sub(f)
                                                      Texto(f, "TerminalTextBox").Text = "01"
                                                      Roteiro.Tecla(f, Keys.F12)
                                                  End Sub},
                   Roteiro.Aviso("Por Favor Informe Uma Descrição Para o Terminal !"),
                   New Roteiro.Passo With {.Quando = oNovo, .Faz = Sub(f) Roteiro.Tecla(f, Keys.F9)},
                   Roteiro.Aviso("Deseja Abandonar o Cadastro do Terminal?", "No"),
                   New Roteiro.Passo With {.Quando = oNovo,
                                           .Faz = Sub(f)
                                                      Assert.Equal("01", Texto(f, "TerminalTextBox").Text)
                                                      Texto(f, "DescricaoTextBox").Text = "CAIXA 1"
                                                      Roteiro.Tecla(f, Keys.F12)
                                                  End Sub},
                   New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Not Texto(f, "TerminalTextBox").Enabled,
                                           .Faz = Sub(f) Roteiro.Tecla(f, Keys.F9)}},
                  Sub(oLoja) Assert.Equal("CAIXA 1", oLoja.Ler("SELECT DSC_TERMINAL FROM TB_TERMINAL WHERE COD_LOJA = '0001' AND COD_TERMINAL = '01'").Rows(0)("DSC_TERMINAL")))
        End Sub

        ''' <summary>
        ''' A terminal with its ECF file: Menu Fiscal / Impressora shows its printer; the printer is
        ''' changed, with two receipt copies and text-file mode, F12 there and F12 on the terminal with
        ''' the change confirmed save them into TB_TERMINAL.
        ''' </summary>
        <Fact>
        Public Sub ImpressoraDoTerminalGravada()
            Abrir(Sub(oLoja)
                      oLoja.Executa("INSERT INTO TB_IMPRESSORAS_FISCAL (COD_IMPRESSORAS_FISCAL, DSC_IMPRESSORAS_FISCAL, COD_LOJA) VALUES ('1', 'BEMA', '0001'), ('2', 'EPSON', '0001') " &
                                    "INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL, FLG_IDENTIFICACAO, COD_IMPRESSORA_FISCAL, IDE_PORTA, QTD_VIAS_CUPOM, FLG_ARQUIVO_TEXTO, FLG_TIPO_TERMINAL) " &
                                    "VALUES ('01', '0001', 'CAIXA 1', 'N', '1', '1', 1, 'N', 'F')")
                      File.WriteAllText(Path.Combine(oLoja.Pasta, "ECF0001.001"), "")
                  End Sub,
                  {New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Texto(f, "DescricaoTextBox").Text = "CAIXA 1",
                                           .Faz = Sub(f)
                                                      Assert.Equal("BEMA", Roteiro.Controle(Of Label)(f, "ImpressoraLabel").Text)
                                                      Roteiro.Controle(Of Button)(f, "MenuButton").PerformClick()
                                                  End Sub},
                   Roteiro.Na(Of FormMenu)(Sub(f)
                                               Assert.Equal("BEMA", Roteiro.Controle(Of Label)(f, "ImpressoraLabel").Text)
                                               Texto(f, "ImpressoraTextBox").Text = "2"
                                               Roteiro.Controle(Of NumericUpDown)(f, "ViasNumericUpDown").Value = 2
                                               Roteiro.Controle(Of CheckBox)(f, "TextoCheckBox").Checked = True
                                               Roteiro.Tecla(f, Keys.F12)
                                           End Sub),
                   Roteiro.Na(Of FormImp001)(Sub(f)
                                                 Assert.Equal("EPSON", Roteiro.Controle(Of Label)(f, "ImpressoraLabel").Text)
                                                 Roteiro.Tecla(f, Keys.F12)
                                             End Sub),
                   Roteiro.Aviso("Deseja Salvar a Alteração ?", "Yes"),
                   Roteiro.Na(Of FormImp001)(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(oLoja)
                      With oLoja.Ler("SELECT COD_IMPRESSORA_FISCAL, QTD_VIAS_CUPOM, FLG_ARQUIVO_TEXTO FROM TB_TERMINAL WHERE COD_LOJA = '0001' AND COD_TERMINAL = '01'").Rows(0)
                          Assert.Equal("2", .Item("COD_IMPRESSORA_FISCAL"))
                          Assert.Equal(2, CInt(.Item("QTD_VIAS_CUPOM")))
                          Assert.Equal("S", .Item("FLG_ARQUIVO_TEXTO"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>
        ''' Two terminals: F3 lists them and Enter on the second loads it on the screen; F8 confirmed deletes
        ''' it, and the screen goes back to the one left.
        ''' </summary>
        <Fact>
        Public Sub TerminalEscolhidoEExcluido()
            Abrir(Sub(oLoja) oLoja.Executa("INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL, FLG_IDENTIFICACAO) VALUES ('01', '0001', 'CAIXA 1', 'N'), ('02', '0001', 'CAIXA 2', 'S')"),
                  {New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Texto(f, "DescricaoTextBox").Text = "CAIXA 1",
                                           .Faz = Sub(f) Roteiro.Tecla(f, Keys.F3)},
                   Roteiro.Na(Of FormBrowser)(Sub(f)
                                                  Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "TerminalDataGridView")
                                                  Assert.Equal(2, oGrade.Rows.Count)
                                                  oGrade.CurrentCell = oGrade.Rows(1).Cells(0)
                                                  Roteiro.Tecla(oGrade, Keys.Enter)
                                              End Sub),
                   Roteiro.Na(Of FormImp001)(Sub(f)
                                                 Assert.Equal("CAIXA 2", Texto(f, "DescricaoTextBox").Text)
                                                 Assert.True(Roteiro.Controle(Of RadioButton)(f, "SimRadioButton").Checked)
                                                 Roteiro.Tecla(f, Keys.F8)
                                             End Sub),
                   Roteiro.Aviso("Exclui Terminal?", "Yes"),
                   Roteiro.Na(Of FormImp001)(Sub(f)
                                                 Assert.Equal("CAIXA 1", Texto(f, "DescricaoTextBox").Text)
                                                 Roteiro.Tecla(f, Keys.F9)
                                             End Sub)},
                  Sub(oLoja) Assert.Equal({"01"}, oLoja.Ler("SELECT COD_TERMINAL FROM TB_TERMINAL WHERE COD_LOJA = '0001'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("COD_TERMINAL"))).ToArray))
        End Sub

        ''' <summary>
        ''' A store of a PAF-ECF state (SP): Alt+F pressed on the display opens the fiscal menu (068) on the terminal of
        ''' online.ini [MENU FISCAL], its functions listed.
        ''' </summary>
        <Fact>
        Public Sub AltFAbreOMenuFiscal()
            Try
                Abrir(Sub(oLoja)
                          oLoja.Executa("UPDATE TB_EMPRESAS SET UF = 'SP' WHERE COD_LOJA = '0001' " &
                                        "INSERT INTO TB_TERMINAL (COD_TERMINAL, COD_LOJA, DSC_TERMINAL, FLG_IDENTIFICACAO, COD_IMPRESSORA_FISCAL, FLG_TIPO_TERMINAL) VALUES ('01', '0001', 'CAIXA 1', 'N', 'N', 'F')")
                          Assert.True(Almevik.ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, True))
                          Auxiliares.Publicas.objINI.VarIni("MENU FISCAL", "Terminal", "01", Path.Combine(oLoja.Pasta, "online.ini"), "W")
                      End Sub,
                      {New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Texto(f, "DescricaoTextBox").Text = "CAIXA 1",
                                               .Faz = Sub(f) Teclado.Envia(f, "alt+f")},
                       New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is PAF.FormMenuFiscal AndAlso Roteiro.Controle(Of ListBox)(f, "MenuListBox").Items.Count > 0,
                                               .Faz = Sub(f) Teclado.Envia(f, "F9")},
                       Roteiro.Na(Of FormImp001)(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                      Sub(oLoja)
                      End Sub)
            Finally
                Almevik.ProPublicas._bPaf = False
            End Try
        End Sub

    End Class

End Namespace
