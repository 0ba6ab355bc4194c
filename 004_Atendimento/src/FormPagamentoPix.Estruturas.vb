' Declares the payment-method, operation and client-type codes and the value structures used by
' the Pix payment form, and handles typing in its seven amount boxes. As the user types, each key
' press goes through Auxiliares.FormatVal.Valor with two decimal places. When a box is left, its
' control name is mapped to a MeioPagamento code, the text is reformatted, and AtualizaCampo
' receives the box and that code. For the Prazo box, the code depends on shared state in
' publica.oCliDataRow. Errors in either handler are shown in a message box instead of being
' raised.
Imports Almevik.FuncProduto
Imports Identificacao
Imports TorneRia
Imports Integracao
Imports Boleto
Imports Almevik

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variaveis"
    ''' <summary>
    ''' Values start at 1 and count up, so Pix is 12; Valor_Validated passes these numbers to
    ''' AtualizaCampo.
    ''' </summary>
    Enum MeioPagamento
        Dinheiro = 1
        Cheque
        Cartao
        Prazo
        Outros
        TEF
        ChequeConsulta
        Normal
        ContaCorrente
        Convenio
        Crediario
        PIX
    End Enum
    Enum Tipo
        Devolucao = 1
        Quitacao = 2
        Venda = 3
    End Enum
    ''' <summary>
    ''' Compared against the COD_TIPO_CLIENTE column of the current client row to choose the Prazo
    ''' payment code.
    ''' </summary>
    Enum TipoCliente
        Normal = 1
        Crediario
        ContaCorrente
        Convenio
        PBM
        ConvenioOnLine
    End Enum

    ''' <summary>
    ''' Being a Structure, assigning one variable to another copies all of these fields.
    ''' </summary>
    Public Structure InfoPgto
        Public dLiquido As Decimal
        Public dPerDesconto As Decimal
        Public dVlrDesconto As Decimal
        Public dVlrDescFinal As Decimal
        Public dTroco As Decimal
        Public dBruto As Decimal
        Public dVlrImposto As Decimal
        Public dVlrFrete As Decimal
        Public dVlrAcrescimo As Decimal
        Public sNroVenda As String
        Public sDocFiscal As String
        Public sStatus As String
        Public sPagto As String
        Public sDtaVenda As String
        Public sCodConsumidor As String
        Public iTipoOpe As Integer
        Public bDescontoItem As Boolean
    End Structure
    Public Structure HabPagto
        Public bDInheiro As Boolean
        Public bCheque As Boolean
        Public bChequeOn As Boolean
        Public bCartao As Boolean
        Public bCartaoOn As Boolean
        Public bPrazo As Boolean
        Public bOutros As Boolean
        Public bPix As Boolean
    End Structure
    Public Structure Pbm
        Public sAutorizacao As String
        Public sDscPbm As String
        Public sCodPBM As String
        Public dValorPbm As Decimal
    End Structure
    ''' <summary>
    ''' The payment names the screen shows beside each amount field.
    ''' </summary>
    Private Const tbDinheiro As String = "Dinheiro", tbCheque As String = "Cheque", tbCartao As String = "Cartão", tbCartaoOn As String = "Cartão TEF",
                  tbPrazo As String = "Prazo", tbOutros As String = "Outros", tbPix As String = "Pix"
Public Class clsTextBox
        Public oText As TextBox
        Public sMeioPgto As String
        Public sPagtoTela As String
    End Class

#End Region

#Region "Leitura Tecla"
    ''' <summary>
    ''' A single handler serves all seven amount boxes; the same formatter is called again with True
    ''' and no key event when a box is left.
    ''' </summary>
    Private Sub Valor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DinheiroTextBox.KeyPress, ChequeTextBox.KeyPress, CartaoTextBox.KeyPress, PrazoTextBox.KeyPress, OutrosTextBox.KeyPress, CartaoOnTextBox.KeyPress, PixTextBox.KeyPress
        Try
            Auxiliares.FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Valor_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Valor_Validated(sender As Object, e As System.EventArgs) Handles CartaoTextBox.Validated, CartaoOnTextBox.Validated, DinheiroTextBox.Validated, ChequeTextBox.Validated, PrazoTextBox.Validated, OutrosTextBox.Validated, PixTextBox.Validated
        ' If the sender's name matches no case, -1 stays and is still passed to AtualizaCampo.
        Dim iMeioPgto = -1
        Try
            ' Matching uses the control's upper-cased Name, so renaming a box in the designer
            ' leaves its code at -1.
            Select Case sender.NAME.ToString().ToUpper
                Case "DINHEIROTEXTBOX" : iMeioPgto = MeioPagamento.Dinheiro
                Case "CARTAOONTEXTBOX" : iMeioPgto = MeioPagamento.TEF
                Case "CARTAOTEXTBOX" : iMeioPgto = MeioPagamento.Cartao
                Case "CHEQUETEXTBOX" : iMeioPgto = MeioPagamento.Cheque
                ' With no client row loaded, Prazo counts as ContaCorrente; with one, Convenio and
                ' Crediario clients get their own codes, and every other type, including Normal
                ' and PBM, falls back to ContaCorrente.
                Case "PRAZOTEXTBOX" : If publica.oCliDataRow Is Nothing = False Then
                                          '16.08.2022
                                          Select Case publica.oCliDataRow.Item("COD_TIPO_CLIENTE")
                                              Case TipoCliente.Convenio
                                                  iMeioPgto = MeioPagamento.Convenio
                                              Case TipoCliente.Crediario
                                                  iMeioPgto = MeioPagamento.Crediario
                                              Case Else
                                                  iMeioPgto = MeioPagamento.ContaCorrente
                                          End Select

                                      Else
                                          iMeioPgto = MeioPagamento.ContaCorrente
                                      End If
                Case "OUTROSTEXTBOX" : iMeioPgto = MeioPagamento.Outros
                Case "PIXTEXTBOX" : iMeioPgto = MeioPagamento.PIX
            End Select
            ' Formatting runs before AtualizaCampo, so that call receives the box with its text
            ' already formatted.
            Auxiliares.FormatVal.Valor(Nothing, sender, True, 2)
            AtualizaCampo(sender, iMeioPgto)
            ' Selecting the whole text means the next typing replaces the amount when the user
            ' comes back to the box.
            sender.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Valor_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


End Class
