' Holds part of FormCpa011: field checks for the Nota, Modelo, Serie and Data inputs, an override
' that makes ValidateChildren succeed, two column enums and two data structures. Campos_Validating
' is wired to four Validating events and does nothing while _exitRequested is set or the F9 exit
' button has focus, so leaving the form raises no prompts. It only shows messages and clears a bad
' date; e.Cancel is not set, so focus still leaves the field.
Imports Auxiliares.Publicas

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

#Region "ValidaCampos"
    Private Sub Campos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles NotaTextBox.Validating, ModeloTextBox.Validating, SerieTextBox.Validating, DataMaskedTextBox.Validating
        Try
            If Not _exitRequested Then

                If Not F9SairButton.Focused Then
                    ' sender is late-bound, so its name and text are read at run time and matched
                    ' in upper case; a non-date field holding "  " gives "Por Favor Prencheer o
                    ' Campo NOTA".
                    If sender.name.ToString.ToUpper() <> "DATAMASKEDTEXTBOX" AndAlso Trim(sender.text) = String.Empty Then
                        MessageBox.Show("Por Favor Prencheer o Campo " & sender.name.ToString.ToUpper().Replace("TEXTBOX", ""), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf sender.name.ToString.ToUpper() = "DATAMASKEDTEXTBOX" AndAlso Trim(sender.text.Replace("/", "")) = String.Empty Then
                        ' The date mask keeps its "/" literals in Text, so they are removed before
                        ' the blank test: "  /  /" becomes empty and the message names the field
                        ' DATA.
                        MessageBox.Show("Por Favor Prencheer o Campo " & sender.name.ToString.ToUpper().Replace("MASKEDTEXTBOX", ""), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ElseIf sender.name.ToString.ToUpper() = "DATAMASKEDTEXTBOX" AndAlso Not objAUX.TestData(DataMaskedTextBox.Text) Then
                        ' A date that is filled but fails objAUX.TestData is cleared after the
                        ' message, so the user must type it again.
                        MessageBox.Show("Data Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        DataMaskedTextBox.Text = String.Empty
                    ElseIf sender.name.ToString.ToUpper() = "EMISSAOMASKEDTEXTBOX" AndAlso Not objAUX.TestData(EmissaoMaskedTextBox.Text) Then
                        MessageBox.Show("Data De Emissão Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        EmissaoMaskedTextBox.Text = String.Empty
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception during the check is shown in a box and not passed on, so validation
            ' never stops the form.
            MessageBox.Show(ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

    ' Mono validates every field as the form closes (WM_CLOSE), so leaving the order with F9 answered
    ' "Por Favor Prencheer o Campo" for each empty field of the Nota tab; .NET validates none as a dialog closes.
    Public Overrides Function ValidateChildren() As Boolean
        ' Callers of ValidateChildren get True whatever the fields hold; Campos_Validating still
        ' runs as focus leaves each field.
        Return True
    End Function

    ''' <summary>
    ''' Values start at 0 in declaration order, so Codigo = 0, Compra = 9 and COD_LINHA_PRODUTO =
    ''' 42; inserting a member shifts every later value.
    ''' </summary>
    Public Enum Colunas
        Codigo
        Descricao
        Pendente
        Pedido
        Estoque
        Estoque_Minimo
        Demanda_Informada
        Demanda_Calculada
        Atendido
        Compra
        Unitario
        Total
        Embalagem
        Sugestao
        Linha
        Fabricante
        Tributacao
        Margem
        Atributo_1
        Atributo_2
        ABCQ
        ABCV
        RANKQ
        RANKV
        Ultima_Compra
        Ultima_Venda
        Valor_Compra
        Valor_Venda
        Tributado
        Seq
        faltas
        VlrVenda
        VlrDesc1
        Alternativo
        CFOP
        NOTA
        FORNECEDOR
        FANTASIA_EMPRESA
        DSC_GRUPO_PRODUTO
        DSC_TECNICO
        DTA_HRA_NOTA
        SEL
        COD_LINHA_PRODUTO
    End Enum

    ''' <summary>
    ''' Numbered from 0 the same way: CODIGO = 0, VALOR = 12, ALTERNATIVO = 18.
    ''' </summary>
    Public Enum Coluns
        CODIGO
        DESCRICAO
        RECEBIDO
        DESCONTO
        UNITARIO
        LIQUIDO
        ORDEM
        TRIBUTADO
        TRIBUTACAO
        EMBALAGEM
        UNIDADE
        SITUACAO
        VALOR
        ICMS
        IPI
        PIPI
        CFOP
        SUBSTITUICAO
        ALTERNATIVO
    End Enum

    ''' <summary>
    ''' A value type whose Dim fields are public; a new instance has every Decimal at 0 and both
    ''' Booleans False, and assigning it copies all fields.
    ''' </summary>
    Public Structure DadoNota

        Dim dBruto As Decimal
        Dim dDescPro As Decimal
        Dim dRepasse As Decimal
        Dim dLiquido As Decimal
        Dim dDescGeral As Decimal
        Dim dSubstituicao As Decimal
        Dim dSubstituido As Decimal
        Dim dOutros As Decimal
        Dim dIpi As Decimal
        Dim dFrete As Decimal
        Dim dBaseIcms As Decimal
        Dim dPercGeral As Decimal
        Dim dPerSubs As Decimal
        Dim dPerRepasse As Decimal
        Dim bDados As Boolean
        Dim bNota As Boolean
        Dim dTotal As Decimal
    End Structure

    ''' <summary>
    ''' String fields start as Nothing, not as an empty string, and numeric fields start at 0 until
    ''' assigned.
    ''' </summary>
    Public Structure strProduto
        Dim sCodProd As String
        Dim sDscProd As String
        Dim sNroCfop As String
        Dim sCodTrib As String
        Dim sCodUni As String
        Dim sMod As String
        Dim sSerie As String
        Dim sNroNota As String
        Dim sUni As String
        Dim sCodSit As String
        Dim sFlgOpe As String
        Dim sDtMov As String
        Dim dVlrBase As Decimal
        Dim dEntrada As Decimal
        Dim dQtdAnt As Decimal
        Dim dVlrLiq As Decimal
        Dim dPertri As Decimal
        Dim dVlrIcms As Decimal
        Dim dVlrCmp As Decimal
        Dim dVlrIpi As Decimal
        Dim dEstAnt As Decimal
        Dim dPerDesc As Decimal
        Dim dVlrSubs As Decimal
        Dim dVlrMVA As Decimal
        Dim dQtdMov As Decimal
        Dim dVlrItem As Decimal
        Dim dVlrPmu As Decimal
        Dim dQtdEmb As Decimal
        Dim dQtdEst As Decimal
        Dim iSeq As Integer
    End Structure
End Class
