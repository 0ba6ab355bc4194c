' Turns footer lines of a received order file into DadosRodape records, loads the file layout for
' an order chosen in the grid, maps keys to the form's buttons, and declares the field-code enums
' and record structures. Each layout row describes one field (code in IDE_CAMPO plus position,
' size and format columns). RodapeEntrada passes that row and the raw line to Formata and stores
' the result in the matching structure field. VerificaLayout fills those layout rows through the
' form-level _oComando and _oAdo objects. Enum members take implicit values 0, 1, 2… in declared
' order, so reordering them changes which IDE_CAMPO code each field matches.
Imports Auxiliares.Auxiliares
Imports System.Data.Odbc
Imports Conexao
Imports AlmeVik.CarregaProduto
Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

#Region "< Declarações >"
#End Region

#Region "< RodapeEntrada >"
    ''' <summary>
    ''' Appends one new DadosRodape to strRodape and fills it from slinha using every layout row in
    ''' drRodape. It returns True on success, and also when drRodape is Nothing, in which case
    ''' nothing is appended. On any exception it shows a message box and returns False, and the
    ''' element already appended stays in the array with only some fields set.
    ''' </summary>
    Private Function RodapeEntrada(ByVal slinha As String, ByVal drRodape() As DataRow, ByRef strRodape() As DadosRodape) As Boolean
        ' Declared outside the loop so the Catch block can still read which layout row was being
        ' handled.
        Dim i As Integer = 0
        Dim sErro As String = String.Empty
        Try
            If drRodape IsNot Nothing Then
                If strRodape Is Nothing Then
                    ' A Nothing array becomes a one-element array, so the first footer goes to
                    ' index 0.
                    ReDim strRodape(0)
                Else
                    ' Grows the array by one while keeping existing footers: with length 2 the new
                    ' upper bound is 2, giving length 3 with a default element at the end.
                    ReDim Preserve strRodape(strRodape.Length)
                End If
                ' Targets the element just appended, so earlier footers are never overwritten.
                With strRodape(strRodape.Length - 1)
                    For i = 0 To drRodape.Length - 1
                        ' IDE_CAMPO is compared with the numeric Rodape_Entrada values. Codes with
                        ' no Case here, such as VALOR_BRUTO (2) and QUANTIDADE_ITENS_NÃO_ATENDIDA
                        ' (14), are skipped silently.
                        Select Case drRodape(i)("IDE_CAMPO")
                            Case Rodape_Entrada.CAMPO_FIXO
                                ' Each branch passes the same layout columns, in the same order,
                                ' plus the raw line and "N" to Formata; only the target field and
                                ' the conversion of the returned text differ.
                                .sFixo = Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N")
                            Case Rodape_Entrada.CODIGO_DO_MOTIVO
                                .sCODIGO = Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N")
                            Case Rodape_Entrada.DESCRIÇAO_DO_MOTIVO
                                .sMOTIVO = Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N")
                            Case Rodape_Entrada.IDENTIFICADOR
                                .sIDENTIFICADOR = Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N")
                            Case Rodape_Entrada.NUMERO_DA_LINHA
                                ' CInt throws when the extracted text is not a whole number, and
                                ' the Catch reports it with this row's field code.
                                .iNROLINHA = CInt(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N"))
                            Case Rodape_Entrada.NUMERO_DO_PEDIDO
                                .sNROPEDIDO = Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N")
                            Case Rodape_Entrada.QUANTIDADE_ITENS_PEDIDO
                                ' Dots are turned into commas before Convert.ToDecimal, which
                                ' parses with the current culture. Under a comma-decimal culture,
                                ' "12.50" becomes "12,50" and then 12.5.
                                .dQTDITENSPEDIDO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.QUANTIDADE_ITENS_RECEBIDO
                                ' The target field is spelled dQIDITENSRECEBIDO in the structure,
                                ' and the name must match it as written.
                                .dQIDITENSRECEBIDO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.VALOR_DESCONTO_TOTAL
                                .dVLRDESCONTO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.VALOR_DO_PEDIDO
                                .dVLRPEDIDO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.VALOR_RECEBIDO
                                .dVLRRECEBIDO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.VALOR_RETIDO
                                .dVLRRETIDO = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                            Case Rodape_Entrada.LIMITE_DISPONIVEL
                                .dLimite = Convert.ToDecimal(Formata(drRodape(i)("NUM_INICIO"), drRodape(i)("NUM_FINAL"), drRodape(i)("NUM_TAMANHO"), drRodape(i)("FLAG_COMPLETAR"), drRodape(i)("FLAG_ALINHAR"), drRodape(i)("QTA_CASAS"), drRodape(i)("FLAG_TIPO"), drRodape(i)("FLAG_DECIMAL"), drRodape(i)("DSC_DESCRICAO"), slinha, "N").Replace(".", ","))
                        End Select
                    Next
                End With
            End If
            ' Set only after every layout row has been processed without an exception.
            RodapeEntrada = True
        Catch ex As Exception
            sErro = ex.Message
            RodapeEntrada = False
            If drRodape IsNot Nothing Then
                ' i still indexes the layout row whose conversion failed, so the message names its
                ' field code.
                sErro = sErro & (vbCrLf & "Campo = " & drRodape(i)("IDE_CAMPO"))
            End If
            MessageBox.Show(sErro, "Erro RodapeEntrada", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "< sair >"
    ''' <summary>
    ''' Closes the form.
    ''' </summary>
    Private Sub sair()
        Close()
    End Sub
#End Region

#Region "< VerificaLayout >"
    ''' <summary>
    ''' Replaces dtLayout with a new table holding the layout rows for FTP file iIdeFtp. The
    ''' direction flag comes from the grid row iRow: FLAG_PEDIDO "G" sends "S"; "T" sends "E", or
    ''' "S" when bRenvio is True. Any other value adds no FLAGARQUIVOLAYOUT parameter. It returns
    ''' True only when the read succeeds and returns at least one row.
    ''' </summary>
    Private Function VerificaLayout(ByVal iRow As Integer, ByRef dtLayout As DataTable, ByVal bRenvio As Boolean, ByVal iIdeFtp As Integer) As Boolean
        Try
            dtLayout = New DataTable
            VerificaLayout = False
            ' The command object is shared by the form, so its parameters are cleared first and
            ' values from a previous query do not carry over.
            _oComando.CommandText = CommandComunicacao.Layout()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("CODARQUIVOFTP", iIdeFtp)
                If PedidosDataGridView.Rows(iRow).Cells("FLAG_PEDIDO").Value = "G" Then
                    .AddWithValue("FLAGARQUIVOLAYOUT", "S")
                ElseIf PedidosDataGridView.Rows(iRow).Cells("FLAG_PEDIDO").Value = "T" Then
                    If Not bRenvio Then
                        .AddWithValue("FLAGARQUIVOLAYOUT", "E")
                    Else
                        .AddWithValue("FLAGARQUIVOLAYOUT", "S")
                    End If
                End If
            End With
            If _oAdo.GenericReadSql(dtLayout, _oComando, "Layout", Nothing, True) AndAlso dtLayout.Rows.Count > 0 Then
                ' When _drCoteFacil is set, every loaded layout row gets FLG_ESPACO = "S". The
                ' change is made only in the in-memory table, for later formatting to use.
                If _drCoteFacil IsNot Nothing Then
                    For i As Integer = 0 To dtLayout.Rows.Count - 1
                        dtLayout.Rows(i)("FLG_ESPACO") = "S"
                    Next
                End If
                VerificaLayout = True
            Else
                ' Shown both when the read fails and when it returns no rows, so the caller only
                ' sees False.
                MessageBox.Show(" Fornecedor sem Layout Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                VerificaLayout = False
            End If
        Catch ex As Exception
            VerificaLayout = False
            MessageBox.Show(ex.Message, "Erro VerificaLayout", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

#Region "< FormCom002_KeyDown >"
    ''' <summary>
    ''' Maps Escape or F9 to the F9 button, Space or F5 to the F5 button, and F6 and F12 to their
    ''' buttons, by calling each click handler directly with empty event args. Other keys are
    ''' ignored.
    ''' </summary>
    Private Sub FormCom002_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue()
                Case Keys.Escape, Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                    Exit Sub
                Case Keys.Space, Keys.F5
                    F5Button_Click(sender, New System.EventArgs)
                    Exit Sub
                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)
                    Exit Sub
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Erro FormCom002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Enter in the order grid runs Executar on the current selection, and any exception it raises
    ''' is shown under this handler's title.
    ''' </summary>
    Private Sub PedidosDataGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PedidosDataGridView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Executar()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PedidosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Enum"

    ''' <summary>
    ''' CoteFacil has the explicit value 1, so no member maps to 0.
    ''' </summary>
    Public Enum TipoWs
        CoteFacil = 1
    End Enum

    ''' <summary>
    ''' Header field codes: CAMPO_FIXO = 0 through NUMERO_PEDIDO_FORNECEDOR = 13, in declared order.
    ''' </summary>
    Public Enum Cabecalho
        CAMPO_FIXO
        NÚMERO_DA_LINHA
        CNPJ_CLIENTE
        DATA_DA_GERAÇÃO
        HORA_DO_PEDIDO
        NÚMERO_DO_PEDIDO
        CÓDIGO_NO_FORNECEDOR
        PROMOÇÃO_TABELA_CONDIÇÃO
        PAGAMENTO_FATURAMENTO
        VENCIMENTO_PAGAMENTO
        RETIRADA
        ESTADUAL_INTERESTADUAL
        IDENTIFICADOR
        NUMERO_PEDIDO_FORNECEDOR
    End Enum

    ''' <summary>
    ''' Footer field codes for incoming files, read by RodapeEntrada. For example, VALOR_DO_PEDIDO
    ''' is 5, so a layout row with IDE_CAMPO 5 fills dVLRPEDIDO.
    ''' </summary>
    Public Enum Rodape_Entrada
        CAMPO_FIXO
        NUMERO_DA_LINHA
        VALOR_BRUTO
        QUANTIDADE_ITENS_PEDIDO
        QUANTIDADE_ITENS_RECEBIDO
        VALOR_DO_PEDIDO
        VALOR_RECEBIDO
        VALOR_DESCONTO_TOTAL
        VALOR_RETIDO
        CODIGO_DO_MOTIVO
        DESCRIÇAO_DO_MOTIVO
        NUMERO_DO_PEDIDO
        IDENTIFICADOR
        LIMITE_DISPONIVEL
        QUANTIDADE_ITENS_NÃO_ATENDIDA
    End Enum

    ''' <summary>
    ''' Footer field codes for outgoing files, 0 to 12. They share names with Rodape_Entrada but not
    ''' values: QUANTIDADE_DE_PRODUTO takes the 2 that VALOR_BRUTO has there.
    ''' </summary>
    Public Enum Rodape_Saida
        CAMPO_FIXO
        NÚMERO_DA_LINHA
        QUANTIDADE_DE_PRODUTO
        QUANTIDADE_ITENS_PEDIDO
        QUANTIDADE_ITENS_RECEBIDO
        VALOR_DO_PEDIDO
        VALOR_RECEBIDO
        VALOR_DESCONTO_TOTAL
        VALOR_RETIDO
        CÓDIGO_DO_MOTIVO
        DESCRIÇÃO_DO_MOTIVO
        NÚMERO_DO_PEDIDO
        IDENTIFICADOR

    End Enum

    ''' <summary>
    ''' Body field codes for incoming lines, 0 (CAMPO_FIXO) to 11 (QUANTIDADE_NÃO_ATENDIDA).
    ''' </summary>
    Public Enum Corpo_Entrada
        CAMPO_FIXO
        NÚMERO_DA_LINHA
        CÓDIGO_DO_PRODUTO
        CÓDIGO_ALTERNATIVO
        VALOR_UNITARIO
        QUANTIDADE_PEDIDA
        QUANTIDADE_ATENDIDA
        IDENTIFICADOR
        PERCENTUAL_DESCONTO
        STATUS_PRODUTO
        MOTIVO
        QUANTIDADE_NÃO_ATENDIDA

    End Enum

    ''' <summary>
    ''' Body field codes for outgoing lines, 0 to 7. Here QUANTIDADE_PEDIDA is 4, while in
    ''' Corpo_Entrada it is 5.
    ''' </summary>
    Public Enum Corpo_Saida
        CAMPO_FIXO
        NÚMERO_DA_LINHA
        CÓDIGO_DO_PRODUTO
        CÓDIGO_ALTERNATIVO
        QUANTIDADE_PEDIDA
        DESCRICAO_PRODUTO
        FABRICANTE
        Identificador
    End Enum

#End Region

#Region "< Estruturas >"

    ''' <summary>
    ''' Holds one parsed header line. Every field is kept as text except the line number, which is
    ''' an Integer.
    ''' </summary>
    Public Structure DadosCabecalho
        Dim sFixo As String
        Dim sCNPJ As String
        Dim sDTAGERAÇÃO As String
        Dim sHORA As String
        Dim sNROPEDIDO As String
        Dim sCÓDIGO As String
        Dim sTABELA As String
        Dim sPAGAMENTO As String
        Dim sVENCIMENTO As String
        Dim sRETIRADA As String
        Dim sESTADUAL As String
        Dim sIDENTIFICADOR As String
        Dim iNROLINHA As Integer
    End Structure

    ''' <summary>
    ''' Holds one body (product) line. The line number is kept as text here, unlike the Integer
    ''' iNROLINHA in the header and footer structures, and quantities, discount and unit price are
    ''' Decimal.
    ''' </summary>
    Public Structure DadosProduto

        Dim sFixo As String
        Dim sNroLinha As String
        Dim sCodProduto As String
        Dim sCodAlternativo As String
        Dim sDscProduto As String
        Dim sFabricante As String
        Dim sIdentificador As String
        Dim sMotivo As String
        Dim sStatus As String
        Dim dQtdPedido As Decimal
        Dim dQtdAtendido As Decimal
        Dim dPerDesconto As Decimal
        Dim dVlrUnitario As Decimal
        Dim dQtdNaoAtendida As Decimal

    End Structure

    ''' <summary>
    ''' Holds one footer line filled by RodapeEntrada. dQTDPRODUTO is not assigned there and stays 0
    ''' unless set elsewhere, and fields whose code is absent from the layout keep their defaults.
    ''' </summary>
    Public Structure DadosRodape
        Dim sFixo As String
        Dim sCODIGO As String
        Dim sMOTIVO As String
        Dim sNROPEDIDO As String
        Dim sIDENTIFICADOR As String
        Dim iNROLINHA As Integer
        Dim dQTDPRODUTO As Decimal
        Dim dQTDITENSPEDIDO As Decimal
        Dim dQIDITENSRECEBIDO As Decimal
        Dim dVLRPEDIDO As Decimal
        Dim dVLRRECEBIDO As Decimal
        Dim dVLRDESCONTO As Decimal
        Dim dVLRRETIDO As Decimal
        Dim dLimite As Decimal
    End Structure

#End Region

End Class
