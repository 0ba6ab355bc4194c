' Drives Manutenção → Limpeza from the menu to the end of its run, then checks the log list the
' screen shows and, in the first test, which seeded rows the cleanup kept. Each test waits for a
' sign that the run has ended (F12Button enabled again, or " FIM" in the list) before reading the
' list and leaving with F9.
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção → Limpeza run from the menu to its end, with the keys typed on the screen.</summary>
    Public Class LimpezaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' With 90 days of backup, F12 and three Yes index the database (003's cursor over the indexes'
        ''' statistics, 060's rebuild of every table), delete what is dated before the limit and keep what
        ''' is newer, clear the monthly inventory (of last month's two counts only the first stays) and shrink the
        ''' database and its log.
        ''' </summary>
        <Fact>
        Public Sub LimpezaApagaOQueAntecedeOLimite()
            Dim dHoje As Date = Date.Today
            ' dMes is the 1st of the previous month: on the 15th of a month it is the 1st of the
            ' month before, and M2 is the day after it. These are last month's two counts.
            Dim dMes As Date = New Date(dHoje.Year, dHoje.Month, 1).AddMonths(-1)
            ' With 90 days of backup, VELHA and V1 (200 days back) fall before the limit, while
            ' NOVA and N1 (10 days back) stay. Of M1 and M2 only M1 should remain, in
            ' TB_INVENTARIO, TB_INVENTARIO_PRODUTO and the 'I' movements.
            Executa("UPDATE TB_EMPRESAS SET NRO_DIAS_BACKUP = 90 WHERE COD_LOJA = '0001' " &
                    "INSERT INTO TB_OCORRENCIA (DSC_OCORRENCIA, DTA_OCORRENCIA, COD_LOJA, COD_TIPO_OCORRENCIA) VALUES ('VELHA', @VELHO, '0001', 'L') " &
                    "INSERT INTO TB_OCORRENCIA (DSC_OCORRENCIA, DTA_OCORRENCIA, COD_LOJA, COD_TIPO_OCORRENCIA) VALUES ('NOVA', @NOVO, '0001', 'L') " &
                    "INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, DTA_MOVIMENTACAO, DTA_ULT_ALTERACAO) VALUES ('V1', '0001', @VELHO, @VELHO), ('N1', '0001', @NOVO, @NOVO), ('M1', '0001', @M1, @M1), ('M2', '0001', @M2, @M2) " &
                    "INSERT INTO TB_INVENTARIO_PRODUTO (NRO_INVENTARIO, COD_LOJA, COD_PRODUTO) VALUES ('V1', '0001', 'L60'), ('N1', '0001', 'L60'), ('M1', '0001', 'L60'), ('M2', '0001', 'L60') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_ESTOQUE_ANTERIOR, QTD_ESTOQUE, DTA_ULT_ALTERACAO) " &
                    "VALUES ('0001', 'L60', 'M1', 'I', @M1, 1, 5, 5, @M1), ('0001', 'L60', 'M2', 'I', @M2, 1, 5, 5, @M2)",
                    "@VELHO", dHoje.AddDays(-200), "@NOVO", dHoje.AddDays(-10), "@M1", dMes, "@M2", dMes.AddDays(1))
            Dim sLista As String = Nothing
            ' F12 is queued with BeginInvoke so that this step returns before the confirmation
            ' messages appear. The first message's text has to carry today − 90 in dd/MM/yyyy, so
            ' it matches only if the screen works out the same limit.
            Abrir(Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "LimpezaButtonRedim")),
                  Pronta(Of EvteVik.FormLimpeza)(Sub(oTela) oTela.BeginInvoke(New Action(Sub() Teclado.Tecla(oTela, "F12")))),
                  Passos.Responde("Todas as Informações com Data Inferior a " & dHoje.AddDays(-90).ToString("dd/MM/yyyy") & " serão Excluídas !" & vbNewLine & "Deseja Continuar ?", "Yes"),
                  Passos.Responde("Confirma Limpeza das Informações da Base de Dados ?", "Yes"),
                  Passos.Responde("Para Executar Essa Função é Recomendado Que Não Use o Sistema. Continua?", "Yes"),
                  Function(oTopo) TypeOf oTopo Is EvteVik.FormLimpeza AndAlso Passos.Controle(Of Button)(oTopo, "F12Button").Enabled AndAlso
                                  Passos.Em(Of EvteVik.FormLimpeza)(Sub(oTela)
                                                                        ' The list is read only after F12Button is enabled
                                                                        ' again, once the run has finished. F9 then leaves
                                                                        ' the screen.
                                                                        sLista = Passos.Controle(Of RichTextBox)(oTela, "RichTextBoxList").Text
                                                                        Passos.Clica(oTela, "F9Button")
                                                                    End Sub)(oTopo),
                  Fecha(Of EvteVik.FormManutencao)(), Sair())
            ' The list puts its newest line first, so a finished run has " FIM" on its first
            ' non-empty line.
            Assert.EndsWith(" FIM", sLista.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)(0))
            Assert.DoesNotContain("** Erro", sLista)
            Assert.DoesNotContain("Erro Indexar", sLista)
            Assert.DoesNotContain("Erro ao Limpar Banco", sLista)
            Assert.Equal({"NOVA"}, Ler("SELECT DSC_OCORRENCIA FROM TB_OCORRENCIA WHERE DSC_OCORRENCIA IN ('VELHA', 'NOVA')").Rows.Cast(Of DataRow).Select(Function(l) CStr(l(0))))
            Assert.Equal({"M1", "N1"}, Ler("SELECT NRO_INVENTARIO FROM TB_INVENTARIO ORDER BY NRO_INVENTARIO").Rows.Cast(Of DataRow).Select(Function(l) CStr(l(0))))
            Assert.Equal({"M1", "N1"}, Ler("SELECT NRO_INVENTARIO FROM TB_INVENTARIO_PRODUTO ORDER BY NRO_INVENTARIO").Rows.Cast(Of DataRow).Select(Function(l) CStr(l(0))))
            Assert.Equal({"M1"}, Ler("SELECT NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE FLG_MOVIMENTACAO = 'I'").Rows.Cast(Of DataRow).Select(Function(l) CStr(l(0))))
        End Sub

        ''' <summary>Ctrl+I pressed on the display, with no question, cleans the database, the list showing it from INICIO to FIM.</summary>
        <Fact>
        Public Sub CtrlILimpaOBanco()
            Dim aLista As String() = Nothing
            Abrir(Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "LimpezaButtonRedim")),
                  Pronta(Of EvteVik.FormLimpeza)(Sub(oTela) Teclado.Tecla(oTela, "ctrl+i")),
                  Function(oTopo) TypeOf oTopo Is EvteVik.FormLimpeza AndAlso Passos.Controle(Of RichTextBox)(oTopo, "RichTextBoxList").Text.Contains(" FIM") AndAlso
                                  Passos.Em(Of EvteVik.FormLimpeza)(Sub(oTela)
                                                                        aLista = Passos.Controle(Of RichTextBox)(oTela, "RichTextBoxList").Text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                                                        Passos.Clica(oTela, "F9Button")
                                                                    End Sub)(oTopo),
                  Fecha(Of EvteVik.FormManutencao)(), Sair())
            ' Each line's first 19 characters are dropped, and the remaining texts are expected
            ' newest first, from FIM back to INICIO.
            Assert.Equal({" FIM", " Limpando Banco", " INICIO"}, aLista.Select(Function(l) l.Substring(19)))
        End Sub

    End Class

End Namespace
