' Opens the benefit programs' settings screen for terminal 01, edits Funcional Card's folder and
' checks the value shown once the screen is back in view mode. The constructor makes PBM "N"
' active and removes the FUNCIONALCARD section so the field starts with nothing saved. Dispose
' removes both and resets the shared terminal that the test sets before building the form.
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>The benefit programs' settings screen as FormSistema's per-terminal link opens it (terminal 01).</summary>
    Public Class ConfigPBMTerminalTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' Deleting first lets the insert run even if an "N" row remains. Clearing the section
            ' keeps a stale folder from satisfying the final assertion.
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'N' " &
                          "INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO) VALUES ('N', 'FUNCIONAL CARD', 'A', GETDATE()) " &
                          "DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'FUNCIONALCARD'")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'N' DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'FUNCIONALCARD'")
            ' _sTerminal is shared state; resetting it keeps a later test that does not set it
            ' from opening the screen for terminal 01.
            CfgPbmPublic._sTerminal = ""
            oLoja.Dispose()
        End Sub

        ''' <summary>Funcional Card's folder saved for the terminal is shown again once the screen is back in view mode.</summary>
        <Fact>
        Public Sub PastaGravadaDoTerminalVoltaATela()
            Dim sMostrada As String = Nothing
            ' Set before the form is built and shown, so the whole dialog runs for terminal 01.
            CfgPbmPublic._sTerminal = "01"
            Using oForm As New FormConfigPBM
                P043.Passos.Executar(Sub() oForm.ShowDialog(),
                    Function(f)
                        Dim cbPbm = P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox")
                        If cbPbm.Items.Count = 0 OrElse Not cbPbm.Enabled Then Return False
                        cbPbm.SelectedValue = "N"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        ' Runs only in edit mode (PBM combo disabled); F12 here saves the typed
                        ' folder.
                        If P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        P043.Passos.Controle(Of TextBox)(f, "TextBox001").Text = "/tmp/funcional"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        If Not P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        ' Captured only once the enabled combo shows view mode after the save; F9
                        ' then closes the screen.
                        sMostrada = P043.Passos.Controle(Of TextBox)(f, "TextBox001").Text
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function)
            End Using
            Assert.Equal("/tmp/funcional", sMostrada)
        End Sub

    End Class

End Namespace
