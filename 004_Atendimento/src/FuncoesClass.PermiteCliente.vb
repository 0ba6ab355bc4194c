' Resolves a discount above the customer's allowed rate: the operator either caps it at that rate
' or asks for authorization, and the outcome comes back through the ByRef arguments.
Imports System.Drawing.Printing
Imports Conexao.GenericCommand
Imports Entregas
Imports Identificacao.FuncoesIdentificacao
Imports Atendimento.Publicas
Imports Auxiliares
Imports ImpressoraFiscal

Partial Public Class FuncoesClass

    ''' <summary>
    ''' When no exception occurs the return value is always True, so callers must read dPerDesc and
    ''' PermiteDesconto to learn the outcome.
    ''' </summary>
    Private Shared Function PermiteCliente(ByVal wtela As IWin32Window, ByVal bCheck As Boolean, ByVal ocomando As Conexao.GenericCommand,
                                          ByVal sNroVenda As String, ByVal sCaixa As String, ByRef dPerDesc As Decimal,
                                           ByRef sCodProduto As String, ByVal sDscCliente As String,
                                           ByVal dPerCliente As Decimal, ByRef PermiteDesconto As Boolean) As Boolean

        Dim oMsg As New Auxiliares.SMessages
        Try
            PermiteCliente = False
            PermiteDesconto = True
            ' The button list pairs with its labels; any reply other than DialogResult.OK goes to
            ' the authorization path.
            Dim resp = oMsg.SvMsgBox("Atenção", "Desconto Informado Maior Que o Permitido Para o Cliente!" & vbNewLine &
                                     sDscCliente & " - " & Auxiliares.Publicas.objAUX.FormatDec(dPerCliente, 2, True) & "%", MessageBoxIcon.Question,
                                        "OK;Yes;", "Ok;Autoriza;", wtela, DialogResult.OK, ContentAlignment.MiddleCenter)

            If resp = DialogResult.OK Then
                ' For example, a requested 15% with a customer rate of 10% leaves dPerDesc at 10.
                dPerDesc = dPerCliente
                Return True
            Else
                'solicita senha de autorização
                If AutorizaDesconto(wtela, dPerDesc, bCheck, ocomando, sNroVenda.Trim, sCaixa, False, sCodProduto, Nothing, False, False) = False Then
                    'não autorizou o desconto
                    dPerDesc = 0
                    ' A refused authorization zeroes the discount and reports it as not allowed.
                    PermiteDesconto = False
                    Return True
                Else
                    Return True
                End If
            End If

        Catch ex As Exception
            ' Prefixes the function name to the original message.
            Throw New Exception("Erro PermiteCliente" & vbNewLine & ex.Message)
        End Try
    End Function
End Class
