' Edits Farmácia Popular (PBM "F") on the settings screen opened for the store, then reads the
' saved keys back through ProPublicas.Configuracao. The constructor makes "F" active, clears the
' Farmacia Popular section and inserts an active promotion '91'; Dispose deletes all three. Each
' test's steps wait on the PBM combo's enabled state: enabled means view mode and disabled means
' edit mode. F12 enters edit mode from view mode and saves from edit mode. F9 leaves edit mode, or
' closes the screen from view mode.
Imports Almevik
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The benefit programs' settings screen as the system settings (060 FormSistema) open it for the
    ''' store, and the Farmácia Popular authorisation reading what it saved.
    ''' </summary>
    Public Class ConfigPBMTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The Farmacia Popular section is matched with its exact casing here, unlike the
            ' upper-cased LIKE used for other sections.
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'F' " &
                          "INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO) VALUES ('F', 'FARMACIA POPULAR', 'A', GETDATE()) " &
                          "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'Farmacia Popular' " &
                          "DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO = '91' " &
                          "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_SHARE) VALUES ('91', 'POPULAR', '20000101', '20991231', 'A', 'M')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'F' " &
                          "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'Farmacia Popular' DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO = '91'")
            oLoja.Dispose()
        End Sub

        <Fact>
        Public Sub LoginEEnderecoGravadosValemParaAAutorizacao()
            ' The empty terminal opens the screen for the store, which is the scope the reads
            ' below use with ProPublicas.sCodLoja.
            CfgPbmPublic._sTerminal = ""
            Using oForm As New FormConfigPBM
                P043.Passos.Executar(Sub() oForm.ShowDialog(),
                    Function(f)
                        ' View mode: waits for the list of programs, selects "F" and enters edit
                        ' mode with F12.
                        Dim cbPbm = P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox")
                        If cbPbm.Items.Count = 0 OrElse Not cbPbm.Enabled Then Return False
                        cbPbm.SelectedValue = "F"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        If P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        ' TextBox001, 002 and 004 are paired by the assertions below with login,
                        ' password and URL; one F12 saves all three.
                        P043.Passos.Controle(Of TextBox)(f, "TextBox001").Text = "farmacia01"
                        P043.Passos.Controle(Of TextBox)(f, "TextBox002").Text = "segredo"
                        P043.Passos.Controle(Of TextBox)(f, "TextBox004").Text = "https://127.0.0.1:8791/fp"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        ' Enabled combo means the save ended in view mode; F9 here closes the
                        ' screen so ShowDialog returns.
                        If Not P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function)
            End Using

            ' Read back as ClassPBM.PreAutorizacao and FPopular.WSFP read them.
            Dim sLogin As String = "", sSenha As String = "", sUrl As String = ""
            ' Login and password are read from the Local scope. The URL is read from the Usuario
            ' scope over the ADM connection with mode "R". Each read therefore checks the place
            ' where the screen must have written that key.
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Usuario Farmacia", sLogin, ProPublicas.ConfiguracaoEnum.Local, "", ProPublicas.sCodLoja)
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Senha Farmacia", sSenha, ProPublicas.ConfiguracaoEnum.Local, "", ProPublicas.sCodLoja)
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "URL", sUrl, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.ADM, "R")
            Assert.Equal("farmacia01", sLogin)
            Assert.Equal("segredo", sSenha)
            Assert.Equal("https://127.0.0.1:8791/fp", sUrl)
        End Sub

        ''' <summary>A promotion picked and then discarded with F9 is not saved with the next edit of the other fields.</summary>
        <Fact>
        Public Sub PromocaoDescartadaNaoEGravadaDepois()
            CfgPbmPublic._sTerminal = ""
            ' Reused as a step twice: it enters edit mode before the discarded change and again
            ' before the second edit.
            Dim Edita = Function(f As Form)
                            Dim cbPbm = P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox")
                            If cbPbm.Items.Count = 0 OrElse Not cbPbm.Enabled Then Return False
                            cbPbm.SelectedValue = "F"
                            P043.Passos.Clica(f, "F12Button")
                            Return True
                        End Function
            Using oForm As New FormConfigPBM
                P043.Passos.Executar(Sub() oForm.ShowDialog(), Edita,
                    Function(f)
                        If P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        ' Index 1 changes the promotion, so F9 meets altered data and asks for the
                        ' confirmation that the next step answers Yes.
                        P043.Passos.Controle(Of ComboBox)(f, "ComboBox001").SelectedIndex = 1
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function,
                    P043.Passos.Responde("Os Dados Alterados Serão Ignorados !" & vbCr & "Confirma ?", "Yes"), Edita,
                    Function(f)
                        If P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        ' Only the login changes in the second edit; a promotion still held from
                        ' the discarded edit would be saved along with it.
                        P043.Passos.Controle(Of TextBox)(f, "TextBox001").Text = "farmacia01"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        If Not P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function)
            End Using

            ' The login proves that the second save happened, while an empty promotion proves that
            ' the discarded choice did not travel with it.
            Dim sLogin As String = "", sPromocao As String = ""
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Usuario Farmacia", sLogin, ProPublicas.ConfiguracaoEnum.Local, "", ProPublicas.sCodLoja)
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "Promocao", sPromocao, ProPublicas.ConfiguracaoEnum.Local, "", ProPublicas.sCodLoja)
            Assert.Equal("farmacia01", sLogin)
            Assert.Equal("", sPromocao)
        End Sub

    End Class

End Namespace
