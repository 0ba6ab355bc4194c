Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' The cash position on the screen, built as Atendimento.Inicio builds it for cashier V1 (the
        ''' form FormCaixa's Check-Out opens, and the one without Pix beside it): every control laid out
        ''' inside the window, the till's 50,00 in cash in its row, and F9 typed on the keyboard leaves it
        ''' with the till still open for the checkout.
        ''' </summary>
        <Theory>
        <InlineData(GetType(Atendimento.FormPosicaoPix))>
        <InlineData(GetType(Atendimento.FormPosicao))>
        Public Sub PosicaoDoCaixaNaTelaSaiPeloTeclado(ByVal oTipo As Type)
            Dim oPosicao As Object = Activator.CreateInstance(oTipo)
            oPosicao._drUsuario = oLoja.Ler("SELECT * FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
            oPosicao._sCaixa = "V1"
            oPosicao._bFaturamento = True
            Dim sSaldo As String = Nothing
            Dim oFalha As Exception = Nothing
            Durante(Function() CType(oPosicao, Form).ShowDialog(),
                    Na(CType(oPosicao, Form), Sub(f)
                                                  Try
                                                      Leiaute.Verifica(f)
                                                  Catch ex As Exception
                                                      oFalha = ex
                                                  End Try
                                                  sSaldo = Controle(Of Control)(f, "SaldoDinheiroLabel").Text
                                                  Teclado.Tecla(f, "F9")
                                              End Sub))
            If oFalha IsNot Nothing Then Throw oFalha
            Assert.Equal("50,00", sSaldo)
            Assert.Equal("A", oPosicao._drCaixa("STS_CAIXA").ToString)
        End Sub

        ''' <summary>
        ''' The till's statement (F2, today's period) printed twice from the cash position of a printer terminal (N) whose
        ''' port is not a number: both prints go to the USB port, the second as the first, with no error.
        ''' </summary>
        <Theory>
        <InlineData(GetType(Atendimento.FormPosicaoPix))>
        <InlineData(GetType(Atendimento.FormPosicao))>
        Public Sub ExtratoImpressoDuasVezesNaPortaUsb(ByVal oTipo As Type)
            oLoja.Executa("UPDATE TB_TERMINAL SET COD_IMPRESSORA_FISCAL = 'N', IDE_PORTA = 'US' WHERE COD_TERMINAL = '01' " &
                          "INSERT INTO TB_CAIXA (COD_LOJA, DTA_HRA_VENDA, DTA_HRA_MOVCAIXA, COD_CAIXA, DSC_MOVCAIXA, TIPO_MOVCAIXA, VLR_MOVCAIXA, COD_MEIO_PAGAMENTO) " &
                          "VALUES ('0001', GETDATE(), GETDATE(), 'V1', 'ENTRADA', 'E', 20, 1)")
            Dim oPosicao As Object = Activator.CreateInstance(oTipo)
            oPosicao._drUsuario = oLoja.Ler("SELECT * FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
            oPosicao._sCaixa = "V1"
            oPosicao._bFaturamento = True
            Dim sPorta As String = Path.Combine(oLoja.Pasta, "USB")
            Dim Imprime As Passo() = {Quando(Of Form)(Function(f) f Is oPosicao AndAlso Mostrada(f) AndAlso Controle(Of Control)(f, "F2Button").Enabled, Sub(f) Teclado.Tecla(f, "F2")),
                                      Quando(Of Almevik.FormDat002)(AddressOf Mostrada, Sub(f) Teclado.Tecla(f, "Return", "Return"))}
            Durante(Function() CType(oPosicao, Form).ShowDialog(),
                    Imprime.Concat(Imprime).Concat({Quando(Of Form)(Function(f) f Is oPosicao AndAlso Controle(Of Control)(f, "F2Button").Enabled, Sub(f) Teclado.Tecla(f, "F9"))}).ToArray)
            Assert.Contains("Extrato Cx. V1", File.ReadAllText(sPorta))
        End Sub

        ''' <summary>
        ''' The till's parameters opened with F4 by a user with full access (the login's MODULO "S"), cash turned off with a
        ''' click and F12 typed: the parameters are confirmed and saved, and the till no longer takes cash.
        ''' </summary>
        <Fact>
        Public Sub ParametrosAbertosComF4SaoGravadosNoF12()
            IO.File.WriteAllText(IO.Path.Combine(oLoja.Pasta, "ECF0001.001"), "")
            Dim oPosicao As New Atendimento.FormPosicaoPix With {._sCaixa = "V1", ._bFaturamento = True,
                ._drUsuario = oLoja.Ler("SELECT *, 'S' AS MODULO FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)}
            Durante(Function() oPosicao.ShowDialog(),
                    Quando(Of Atendimento.FormPosicaoPix)(AddressOf Mostrada, Sub(f) Teclado.Tecla(f, "F4")),
                    Quando(Of Atendimento.FormPosicaoPix)(Function(f) Controle(Of Control)(f, "DinheiroCheckBox").Enabled,
                                                          Sub(f)
                                                              Dim oDinheiro As Control = Controle(Of Control)(f, "DinheiroCheckBox")
                                                              Teclado.Clica(oDinheiro, oDinheiro.ClientRectangle)
                                                              Teclado.Tecla(f, "F12")
                                                          End Sub),
                    Aviso("Confirma Parâmetros ?", "Yes"))
            Assert.Equal("N", oLoja.Ler("SELECT FLG_DINHEIRO FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>F4 typed by a user without full access and its login left with F9: access is refused and F4 is ready again.</summary>
        <Fact>
        Public Sub F4ComLoginAbandonadoFicaDisponivel()
            Dim oPosicao As New Atendimento.FormPosicaoPix With {._sCaixa = "V1", ._bFaturamento = True,
                ._drUsuario = oLoja.Ler("SELECT *, 'N' AS MODULO FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)}
            Dim bF4 As Boolean
            Durante(Function() oPosicao.ShowDialog(),
                    Quando(Of Atendimento.FormPosicaoPix)(AddressOf Mostrada, Sub(f) Teclado.Tecla(f, "F4")),
                    Na(Of Conexao.FormLogSql)(Sub(f) Teclado.Tecla(f, "F9")),
                    Na(oPosicao, Sub(f)
                                     bF4 = Controle(Of Control)(f, "F4Button").Enabled
                                     Teclado.Tecla(f, "F9")
                                 End Sub))
            Assert.True(bF4)
        End Sub

        ''' <summary>
        ''' A closed till of a store of a PAF-ECF state (SP) opened from the cash position on the keyboard: the terminal
        ''' typed into the box that holds the focus is looked up when Enter leaves it, and F12 opens the till on that NF-e
        ''' terminal (its ECF file installed); the opening's PAF check finds no profile for the state, and the checkout opens.
        ''' </summary>
        <Fact>
        Public Sub CaixaFechadoAbertoNoTerminalDigitado()
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET STS_CAIXA = 'F', COD_TERMINAL = NULL WHERE COD_USUARIO_SISTEMA = 'V1' " &
                          "UPDATE TB_TERMINAL SET COD_IMPRESSORA_FISCAL = 'N' WHERE COD_TERMINAL = '01' UPDATE TB_EMPRESAS SET UF = 'SP'")
            Faturamento(Date.Today)
            IO.File.WriteAllText(IO.Path.Combine(oLoja.Pasta, "ECF0001.001"), "")
            Abre("C", Quando(Of Atendimento.FormPosicaoPix)(Function(f) Ativo(f, "TerminalTextBox"), Sub(f)
                                                                                                       Teclado.Digita(f, "01")
                                                                                                       Teclado.Tecla(f, "Return")
                                                                                                   End Sub),
                 Quando(Of Atendimento.FormPosicaoPix)(Function(f) Controle(Of Control)(f, "DscTerminalLabel").Text = "CAIXA 1", Sub(f) Teclado.Tecla(f, "F12")),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Dim drCaixa As DataRow = oLoja.Ler("SELECT * FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
            Assert.Equal({"A", "01"}, {drCaixa("STS_CAIXA").ToString, drCaixa("COD_TERMINAL").ToString.Trim})
        End Sub

        ''' <summary>
        ''' The open checkout of a store of a PAF-ECF state (SP) on its fiscal terminal: Alt+F pressed on the display, as the
        ''' checkout's title offers it, opens the fiscal menu (068) on the checkout's terminal, its functions listed.
        ''' </summary>
        <Fact>
        Public Sub AltFNoCheckOutAbreOMenuFiscal()
            oLoja.Executa("UPDATE TB_TERMINAL SET FLG_TIPO_TERMINAL = 'F' WHERE COD_TERMINAL = '01' UPDATE TB_EMPRESAS SET UF = 'SP'")
            Faturamento(Date.Today)
            Dim sTitulo As String = Nothing
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Teclado.Envia(f, "alt+f")),
                 New Passo With {.Quando = Function(f) TypeOf f Is PAF.FormMenuFiscal AndAlso Controle(Of ListBox)(f, "MenuListBox").Items.Count > 0,
                                 .Faz = Sub(f)
                                            sTitulo = f.Text
                                            Teclado.Envia(f, "F9")
                                        End Sub},
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Assert.EndsWith(" 01 (CAIXA 1)", sTitulo)
        End Sub

    End Class

End Namespace
