' Parses one fixed-width header line of an order text file into a DadosCabecalho record and
' appends it to an array the caller owns. A set of layout rows describes each field: its start,
' end, size, padding, alignment, decimal places, type and description. Each row's IDE_CAMPO picks
' which member of the new record receives the text that Formata cuts from the line. A failure is
' shown to the user in a message box and returned to the caller as False.
Imports FormCom001.ClassConstantes
Imports Auxiliares.Util
Imports Auxiliares.ClassArq
Imports Auxiliares.Format
Imports FormCom001.ClassApoio
Imports Auxiliares.Valida
Imports Almevik.ClassAlmeVik

Partial Public Class FormCom002
    Inherits System.Windows.Forms.Form

#Region "Formata TXT - Pedidos"
    ''' <summary>
    ''' Returns True on success, including when drCab is Nothing, in which case no record is
    ''' appended. strCabecalho is ByRef, so the caller sees the enlarged array.
    ''' </summary>
    Private Function CabeEntrada(ByVal sLinha As String, ByVal drCab() As DataRow, ByRef strCabecalho() As DadosCabecalho) As Boolean
        Dim i As Integer = 0

        Try
            If (Not drCab Is Nothing) Then
                If (strCabecalho Is Nothing) Then
                    ' The first header creates a one-element array, with index 0.
                    ReDim strCabecalho(0)
                Else
                    ' Growing by one keeps the existing records. For example, a Length of 2 gives
                    ' ReDim Preserve(2), which holds indices 0 to 2, and the new record goes at
                    ' index 2.
                    ReDim Preserve strCabecalho(strCabecalho.Length)
                End If

                ' Length - 1 is always the element just added, so every field set below goes into
                ' the new record.
                With strCabecalho(strCabecalho.Length - 1)

                    ' Layout rows are handled in their given order. A row whose IDE_CAMPO matches
                    ' none of the cases is ignored, and a later row with the same IDE_CAMPO
                    ' overwrites an earlier one.
                    For i = 0 To drCab.Length() - 1
                        Select Case drCab(i)("IDE_CAMPO")
                            Case Cabecalho.CAMPO_FIXO
                                ' Every field is cut from the same sLinha with the same final "N"
                                ' argument. Only the layout values from the row differ between
                                ' cases.
                                .sFixo = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                         drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                         drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            ' The line number is the only field converted to Integer. If Formata
                            ' returns text that is not numeric, CInt throws and control passes to
                            ' the Catch block.
                            Case Cabecalho.NÚMERO_DA_LINHA : .iNROLINHA = CInt(Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N"))
                            Case Cabecalho.CNPJ_CLIENTE : .sCNPJ = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.DATA_DA_GERAÇÃO : .sDTAGERAÇÃO = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.HORA_DO_PEDIDO : .sHORA = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.NÚMERO_DO_PEDIDO : .sNROPEDIDO = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.CÓDIGO_NO_FORNECEDOR : .sCÓDIGO = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.PROMOÇÃO_TABELA_CONDIÇÃO : .sTABELA = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.PAGAMENTO_FATURAMENTO : .sPAGAMENTO = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.VENCIMENTO_PAGAMENTO : .sVENCIMENTO = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.RETIRADA : .sRETIRADA = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                            Case Cabecalho.ESTADUAL_INTERESTADUAL : .sESTADUAL = Formata(drCab(i)("NUM_INICIO"), drCab(i)("NUM_FINAL"), drCab(i)("NUM_TAMANHO"),
                                  drCab(i)("FLAG_COMPLETAR"), drCab(i)("FLAG_ALINHAR"), drCab(i)("QTA_CASAS"),
                                  drCab(i)("FLAG_TIPO"), drCab(i)("FLAG_DECIMAL"), drCab(i)("DSC_DESCRICAO"), sLinha, "N")
                        End Select
                    Next

                End With
            End If

            ' Success is reported only when every matched layout row was formatted without an
            ' exception.
            CabeEntrada = True
        Catch ex As Exception
            Dim sTxt As String = ex.Message
            CabeEntrada = False
            If (Not drCab Is Nothing) Then
                ' i still holds the index of the layout row being processed when the exception was
                ' thrown, so the message names the field that failed.
                sTxt = sTxt & vbCrLf & "Campo = " & drCab(i)("IDE_CAMPO")
            End If
            ' The record appended before the loop stays in strCabecalho even when this path runs.
            ' Its fields after the failing one are left unset, and the caller only receives False.
            MessageBox.Show(sTxt, "Erro CabeEntrada", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
#End Region


End Class
