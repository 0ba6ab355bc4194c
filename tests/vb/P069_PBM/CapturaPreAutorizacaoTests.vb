Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The capture screens where the checkout's confirmation of an Epharma (E) or Funcional Card (N)
    ''' pre-authorisation (ClassPBM.ConfirmaPreAutorizacao) takes the seller and the authorisation, typed
    ''' through the display.
    ''' </summary>
    Public Class CapturaPreAutorizacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Dispose()
        End Sub

        ''' <summary>A code of no seller of the store, sent with F12 from its box, is refused there; the screen stays and nothing goes to the programme.</summary>
        Private Shared Sub VendedorInvalidoRecusadoNoF12(Of TCaptura As Form)(ByVal sPbm As String)
            Dim strRet As ClassPBM.ConfirmacaoAutorizacao = Nothing
            Dim bOk As Boolean = P074.Roteiro.Durante(Function() New ClassPBM().ConfirmaPreAutorizacao(Nothing, sPbm, New ClassPBM.Autorizacao With {.sCodTerminal = "01"}, strRet),
                New P074.Roteiro.Passo With {.Quando = Function(f) TypeOf f Is TCaptura AndAlso P074.Roteiro.Mostrada(f),
                                             .Faz = Sub(f)
                                                        Teclado.Digita(f, "X9")
                                                        Teclado.Tecla(f, "F12")
                                                    End Sub},
                P074.Roteiro.Aviso("Usuário Informado Não é Um Vendedor Válido."),
                P074.Roteiro.Na(Of TCaptura)(Sub(f) P074.Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()))
            Assert.False(bOk)
        End Sub

        <Fact>
        Public Sub EpharmaRecusaVendedorInvalidoNoF12()
            VendedorInvalidoRecusadoNoF12(Of FormEpharmaCapturaPreAutorizacao)(ClassPBM.EPHARMA)
        End Sub

        <Fact>
        Public Sub FuncionalCardRecusaVendedorInvalidoNoF12()
            VendedorInvalidoRecusadoNoF12(Of FormFuncionalCardCapturaPreAutorizacao)(ClassPBM.FUNCIONALCARD)
        End Sub

    End Class

End Namespace
