Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The bearer's screen (FormPortador) as Transaction Centre's authorisation opens it: the operators read from
    ''' the client's file in the folder set under TRANSACTION / Caminho, the seller looked up in the store.
    ''' </summary>
    Public Class PortadorTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1' " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER) VALUES ('V1', 'VERA', 'A', 'N')")
            Almevik.ProPublicas.Configuracao(Nothing, "TRANSACTION", "Caminho", oLoja.Pasta, Almevik.ProPublicas.ConfiguracaoEnum.Empresa, "", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1' DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) = 'TRANSACTION'")
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' An operator whose line holds only its name and code, with no complement: chosen, the seller and the card
        ''' typed, and F12 hands them to the authorisation.
        ''' </summary>
        <Fact>
        Public Sub OperadoraSemComplementosConfirmada()
            File.WriteAllText(Path.Combine(oLoja.Pasta, "TcTb_opr.txt"), "PHARMA SAUDE".PadRight(20) & "00012".PadRight(8) & vbCrLf)
            Dim oTela As New PBM.FormPortador
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Mostrada(f),
                                    .Faz = Sub(f)
                                               Controle(Of ComboBox)(f, "OperadoraComboBox").SelectedIndex = 1
                                               For Each aCampo As String() In {({"VendedorTextBox", "V1"}), ({"CartaoTextBox", "6062000000000001"})}
                                                   Dim oCampo As Control = Controle(Of Control)(f, aCampo(0))
                                                   Teclado.Clica(oCampo, oCampo.ClientRectangle)
                                                   Teclado.Digita(f, aCampo(1))
                                               Next
                                               Teclado.Tecla(f, "F12")
                                           End Sub})
            Assert.False(oTela._bF9)
            Assert.Equal({"PHARMA SAUDE", "V1", "6062000000000001"}, {oTela._strRetorno.sOperadora, oTela._strRetorno.sVendedor, oTela._strRetorno.sCartao})
        End Sub

    End Class

End Namespace
