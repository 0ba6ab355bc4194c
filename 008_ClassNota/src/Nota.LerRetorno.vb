' Reads a line-oriented return file for an electronic invoice into a Db_Nota record, then
' completes that record from the product list and customer passed in. The first two characters of
' each line pick its kind: 09 carries the return code, 15 carries tag=value pairs for invoice,
' carrier, additional data, installments and totals, and 30 carries a message. Totals are taken
' from the file's 15 lines only when the caller code is "A" or "S"; otherwise they are computed
' from the products. With an empty path no file is read and everything comes from the products.
' Installments read from the file reach the ByRef list only when the return code is "1".
Option Strict Off
Imports System.Text
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO


Partial Public Class Nota

    '****************************** LERNFE *************************************
    '/// <resumo>
    '/// Leitura do Arquivo retorno da NFE
    '/// </resumo>
    Private Shared Function LerNfe(sQuemChama As String _
                                 , sArquivo As String _
                                 , strProduto As List(Of NotaProduto) _
                                 , strcliente As NotaCliente _
                                 , sNfe As String _
                                 , sCodNatureza As String _
                                 , sOperacao As String _
                                 , sCodMaq As String _
                                 , ByRef strFatura As List(Of Fatura)) As Db_Nota

        Dim strFaturas As New List(Of Fatura)
        Dim strProd As New NotaProduto
        Dim strFat As New Fatura
        Dim drFS As FileStream = Nothing
        Dim srdr As StreamReader = Nothing

        Dim sTag As String = New String(CType(String.Empty, Char()))
        Dim sValor As String = New String(CType(String.Empty, Char()))
        Dim sLinha As String = New String(CType(String.Empty, Char()))
        Dim strdbNota As New Db_Nota
        Try
            ' Installments are collected here, and the list is created only when the first detail
            ' line arrives, so Nothing after the loop means none were read.
            strFaturas = Nothing

            If File.Exists(sArquivo) Then
                'Carrega o arquivo para a leitura linha a linha   
                drFS = New FileStream(sArquivo, FileMode.Open)

                ' Encoding.Default decodes the file with the system's ANSI code page rather than
                ' UTF-8.
                srdr = New StreamReader(drFS, System.Text.Encoding.Default)


                ' A missing caller code becomes "G", which is neither "A" nor "S", so the totals
                ' block further down is skipped and the totals come from the products.
                If sQuemChama Is Nothing Then
                    sQuemChama = "G"
                End If
                ' Set once a VNF total is read, and later decides whether the totals computed from
                ' the products may overwrite the ones from the file.
                Dim lTotal As Boolean = False
                '
                'looping para ler todas as linhas do arquivo 
                '
                While srdr.EndOfStream = False
                    ' Leitura da Linha 
                    sLinha = srdr.ReadLine

                    ' Blank lines are skipped by both dispatches below, so a blank line causes no
                    ' error.
                    If sLinha.Length > 0 Then
                        Select Case sLinha.Substring(0, 2)
                            Case "00" 'Passa
                            Case "01" 'Passa
                            Case "02" 'Passa

                            ' The text after "=" is trimmed and kept as the return code that later
                            ' gates the installment output.
                            Case "09"
                                sTag = objSTR.RetString(sLinha, "=", 1)

                                sValor = objSTR.RetString(sLinha, "=", 2)
                                strdbNota.sCodRetorno = Trim(sValor)

                            Case "10"   'Passa

                            Case "15"
                                ' Le a o tag e o valor 
                                sTag = objSTR.RetString(sLinha, "=", 1)

                                'Tag.... 
                                If sTag.Substring(0, 2) = "15" Then
                                    ' Replace removes every "15" in the tag, not only the leading
                                    ' one, turning "15NFSERIE" into "NFSERIE".
                                    sTag = sTag.Replace("15", "")
                                End If
                                sValor = objSTR.RetString(sLinha, "=", 2)
                                ' Matching ignores case through ToUpper, and tags not listed are
                                ' ignored. The GNFE values are stored untrimmed while the others
                                ' are trimmed.
                                Select Case sTag.ToUpper
                                    'Retorno Invoicy
                                    Case "GNFE_12"
                                        strdbNota.sChacesso = sValor
                                    Case "GNFE_23"
                                        strdbNota.sCodRetornoInvoicy = sValor
                                    Case "GNFE_46"
                                        strdbNota.sCodRetornoSit = sValor
                                    Case "GNFE_48"
                                        strdbNota.sNro_Protocolo = sValor
                                    Case "GNFE_99"
                                    Case "NFSERIE"
                                        strdbNota.sNtfSer = Trim(sValor)
                                    Case "NFMODELO"
                                        strdbNota.sNtfMod = Trim(sValor)

                                    'Transprotadora
                                    Case "TRARAZAOSOCIAL"
                                        strdbNota.sTrRazSc = Trim(sValor)

                                    Case "TRAPLACAVEICULO"
                                        strdbNota.sTrPlaca = Trim(sValor)
                                    Case "TRAUFVEICULO"
                                        strdbNota.sTrUfCar = Trim(sValor)
                                    Case "TRACNPJ"
                                        strdbNota.sTrCgcpf = Trim(sValor)
                                    Case "TRAENDERECO"
                                        strdbNota.sTrEnder = Trim(sValor)
                                    Case "TRAMUNICIPIO"
                                        strdbNota.sTrMunic = Trim(sValor)
                                    Case "TRAUFDESTINO"
                                        strdbNota.sTrDest = Trim(sValor)
                                    Case "TRAINSCRICAO"
                                        strdbNota.sTrIes = Trim(sValor)
                                    Case "TRAQUANTIDADE"
                                        ' Val reads only the leading number, so "12abc" gives 12
                                        ' and text with no digits gives 0 instead of an error.
                                        strdbNota.dTrQtde = CDec(Val(Trim(sValor)))
                                    Case "TRAESPECIE"
                                        strdbNota.sTrEspec = Trim(sValor)
                                    Case "TRAMARCA"
                                        strdbNota.sTrMarca = Trim(sValor)
                                    Case "TRANUMERO"
                                        strdbNota.sTrNum = Trim(sValor)
                                    Case "TRAPESOBRUTO"
                                        ' Weights arrive as integers with three implied decimals,
                                        ' so "12500" becomes 12.5.
                                        strdbNota.dTrPbrut = CDec(Val(Trim(sValor)) / 1000)
                                    Case "TRAPESOLIQUIDO"
                                        strdbNota.dTrPliq = CDec(Val(Trim(sValor)) / 1000)
                                    Case "TRAVALORFRETE"
                                        ' Freight arrives in cents, so "1590" becomes 15.9.
                                        strdbNota.dTrFrete = CDec(Val(Trim(sValor)) / 100)
                                    Case "TRAFRETEPORCONTA"
                                        strdbNota.sTrFrpc = Trim(sValor)

                                    'DADOS ADICIONAIS
                                    Case "TRADADOSADIC1"
                                        strdbNota.sDadAdic1 = Trim(sValor)
                                    Case "TRADADOSADIC2"
                                        strdbNota.sDadAdic2 = Trim(sValor)
                                    Case "TRADADOSADIC3"
                                        strdbNota.sDadAdic3 = Trim(sValor)

                                    'Faturas
                                

                                    Case "FAT"
                                    Case "FATGRUPO"
                                    Case "FATDETALHE"
                                        ' A new Fatura is made for each detail line so that
                                        ' entries already added to the list stay separate.
                                        strFat = New Fatura
                                        sValor = objSTR.RetString(sLinha, "=", 2)
                                        ' An empty value jumps to SAI, the end of the 15 branch,
                                        ' so no empty installment is added.
                                        If sValor.Trim = String.Empty Then
                                            GoTo SAI
                                        End If
                                        If strFaturas Is Nothing Then
                                            strFaturas = New List(Of Fatura)
                                        End If
                                        ' The value is split at "|" and field I+1 is read, with
                                        ' one more pass than there are separators. Field 1 is the
                                        ' installment number, field 2 is skipped, field 3 is the
                                        ' due date and field 4 is the amount in cents, so
                                        ' "3|x|d|15000" gives installment 3 with value 150.
                                        For I As Integer = 0 To objSTR.Occurs(sValor, "|")
                                            Select Case I
                                                Case 0
                                                    strFat.iParcela = CInt(objSTR.RetString(sValor, "|", I + 1))
                                                
                                                Case 2
                                                    strFat.sDtaVenc = objSTR.RetString(sValor, "|", I + 1)

                                                Case 3
                                                    ' CDec throws on non-numeric text, and the outer
                                                    ' handler reports it.
                                                    strFat.dValor = CDec(objSTR.RetString(sValor, "|", I + 1))
                                                    strFat.dValor = strFat.dValor / 100
                                            End Select
                                        Next
                                        strFaturas.Add(strFat)

                                    Case "XMLINVOICY"
                                        strdbNota.XMLInvoicy = sValor
                                End Select

SAI:
                            ' A 30 line keeps only its trimmed value as the note's message, and
                            ' each later 30 line overwrites the one before.
                            Case "30"      'le itens invalidos
                                ' Le a o tag e o valor 
                                sTag = objSTR.RetString(sLinha, "=", 1)
                                sValor = objSTR.RetString(sLinha, "=", 2)
                                strdbNota.sMensagem = Trim(sValor)

                            Case Else

                        End Select

                        ' The same line is examined a second time for totals, but only for callers
                        ' "A" and "S".
                        If sQuemChama = "A" Or sQuemChama = "S" Then

                            'le os valores da NFE
                            Select Case sLinha.Substring(0, 2)
                                Case "15"
                                    ' Le a o tag e o valor 
                                    sTag = objSTR.RetString(sLinha, "=", 1)
                                    sValor = objSTR.RetString(sLinha, "=", 2)
                                    'Tag.... 
                                    If sTag.Substring(0, 2) = "15" Then
                                        ' Here only the first two characters are dropped, unlike
                                        ' the Replace used in the first dispatch.
                                        sTag = sTag.Substring(2)
                                    End If
                                    Select Case sTag.Trim.ToUpper
                                        'Valores
                                        Case "VNF"
                                            ' Marks the totals as coming from the file, so the
                                            ' product totals will not overwrite them.
                                            lTotal = True

                                            ' The integer from IXROVELStrToInt64 carries four
                                            ' implied decimals: 1234567 becomes 123.4567, and
                                            ' Round then gives 123.46, with ties going to the even
                                            ' digit. Each total below follows the same pattern.
                                            strdbNota.dVlLiq = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlLiq = Round(strdbNota.dVlLiq, 2)
                                        Case "VPROD_TTLNFE"
                                            strdbNota.dVlBrt = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlBrt = Round(strdbNota.dVlBrt, 2)
                                        Case "VICMS_TTLNFE" 'çargo d icms
                                            strdbNota.dVlIcms = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlIcms = Round(strdbNota.dVlIcms, 2)
                                        Case "VFRETE_TTLNFE"
                                            strdbNota.dVlFret = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlFret = Round(strdbNota.dVlFret, 2)
                                        Case "VST_TTLNFE" 'çargo de substituição tributaria
                                            strdbNota.dVlrSubst = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlrSubst = Round(strdbNota.dVlrSubst, 2)
                                        Case "VOUTRO_TTLNFE"
                                            strdbNota.dVlOutros = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlOutros = Round(strdbNota.dVlOutros, 2)
                                        Case "VIPI_TTLNFE"
                                            strdbNota.dVlIpi = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlIpi = Round(strdbNota.dVlIpi, 2)
                                        ' This tag and VICMSDESON_TTLNFE are recognized but not
                                        ' stored.
                                        Case "VIPIDEVOL_TTTLNFE"
                                        Case "VFCPST_TTLNFE" 'valor  fcp st 2017
                                            strdbNota.dVlFCP = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlFCP = Round(strdbNota.dVlFCP, 2)
                                        Case "VDESC_TTLNFE" 'valor de desconto 2017
                                            strdbNota.dVlDsc = (objAUX.IXROVELStrToInt64(sValor)) / 10000
                                            strdbNota.dVlDsc = Round(strdbNota.dVlDsc, 2)
                                        Case "VICMSDESON_TTLNFE"
                                    End Select
                            End Select

                        End If
                    End If
                End While

                ' Finaliza com a atualização do cabeçalho
                Dim dtotal As Decimal = 0
                Dim dIcms As Decimal = 0
                Dim vLBruto As Decimal = 0
                Dim VdcDescrizos As Decimal = 0

                ' The summary is filled only when a product list is given. Without one the record
                ' holds only the fields read from the file.
                If Not IsNothing(strProduto) Then

                    For I As Integer = 0 To strProduto.Count - 1
                        strProd = strProduto.Item(I)
                        'PRIMEIRO VALOR
                        Select Case _sValor.ToUpper
                            Case "V"
                                strProd.dVlrUnit = strProd.dVlrVda
                            Case "C"
                                strProd.dVlrUnit = strProd.dVlrCpa
                            Case "U"
                                strProd.dVlrUnit = strProd.dVlPmc
                        End Select

                        ' Despite its name, this adds up quantities, and the sum becomes dQtItens.
                        vLBruto += strProd.dQtde
                        dtotal += strProd.dQtde * strProd.dVlrUnit
                        ' The three per-unit discounts are multiplied by the quantity and the box
                        ' discount is added: quantity 2, discounts 1, 0 and 0, and a box discount
                        ' of 0.5 give 2.5.
                        VdcDescrizos += ((strProd.dDesc1 + strProd.dDesc2 + strProd.dDesc3) * strProd.dQtde) + strProd.dDescCx

                        ' Despite its name, this accumulates the net value, gross minus discount.
                        ' With unit price 10 in the example above, the line adds 20 − 2.5 = 17.5,
                        ' which becomes dVlLiq.
                        dIcms += (strProd.dQtde * strProd.dVlrUnit) - (((strProd.dDesc1 + strProd.dDesc2 + strProd.dDesc3) * strProd.dQtde) + strProd.dDescCx)

                        ' The updated item is written back into the list so the caller sees the
                        ' unit price chosen above.
                        strProduto(I) = strProd
                    Next

                    strdbNota.dQtItens = vLBruto


                    ' Totals read from the file take precedence. Only when no VNF was seen are
                    ' gross, discount and net replaced by the product sums, and freight is set to
                    ' 0.
                    If Not lTotal Then

                        strdbNota.dVlBrt = dtotal
                        strdbNota.dVlDsc = VdcDescrizos
                        strdbNota.dVlLiq = dIcms
                        strdbNota.dVlFret = 0
                    End If


                    strdbNota.dQtPrd = strProduto.Count
                    strdbNota.sNrNota = sNfe

                    ' DTA_FATURAMENTO from drEmpresa supplies the exit, installment and issue
                    ' dates. CDate throws if that column does not hold a date.
                    strdbNota.sDtSai = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))
                    strdbNota.sDsFanta = strcliente.sDscRazao
                    strdbNota.sNrCpf = strcliente.sNroCnpj

                    strdbNota.sDsEnd = strcliente.sDscEndereco
                    strdbNota.sDsBair = strcliente.sBairro
                    strdbNota.sNrCep = strcliente.sNroCep
                    strdbNota.sDsMunic = strcliente.sMunicipio
                    strdbNota.sNrFone = strcliente.sNroTel
                    strdbNota.sCdUf = strcliente.sUF
                    strdbNota.sDtParc = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))

                    ' One installment is always recorded, equal to the net value, whatever
                    ' installment lines the file contained.
                    strdbNota.dQtParc = 1
                    strdbNota.dVlParc = CDec(strdbNota.dVlLiq)
                    strdbNota.dNrPerio = 1

                    'grava
                    strdbNota.sDtEmis = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))


                    'SERIE
                    strdbNota.sCdMaq = sCodMaq
                    strdbNota.dQtPrd = strProduto.Count
                    strdbNota.sNrPerio = String.Empty
                    strdbNota.sNaturez = sCodNatureza
                    strdbNota.sNrVenda = String.Empty
                    strdbNota.sOperacao = sOperacao
                End If

            ElseIf sArquivo = String.Empty Then


                ' With no path, the product sums always set the totals and freight is 0. A path
                ' that is not empty but names no existing file matches neither branch, so the
                ' record stays mostly empty.
                Dim dtotal As Decimal = 0
                Dim dIcms As Decimal = 0
                Dim vLBruto As Decimal = 0
                Dim VdcDescrizos As Decimal = 0
                If Not IsNothing(strProduto) Then

                    For I As Integer = 0 To strProduto.Count - 1
                        strProd = strProduto.Item(I)
                        'PRIMEIRO VALOR
                        Select Case _sValor.ToUpper
                            Case "V"
                                strProd.dVlrUnit = strProd.dVlrVda
                            Case "C"
                                strProd.dVlrUnit = strProd.dVlrCpa
                            Case "U"
                                strProd.dVlrUnit = strProd.dVlPmc
                        End Select

                        vLBruto += strProd.dQtde
                        dtotal += strProd.dQtde * strProd.dVlrUnit
                        ' CDec keeps the discount sums in Decimal even if the product fields are
                        ' of a different numeric type.
                        VdcDescrizos += CDec(((strProd.dDesc1 + strProd.dDesc2 + strProd.dDesc3) * strProd.dQtde) + strProd.dDescCx)
                        dIcms += CDec(strProd.dQtde * strProd.dVlrUnit) - CDec(((strProd.dDesc1 + strProd.dDesc2 + strProd.dDesc3) * strProd.dQtde) + strProd.dDescCx)
                        strProduto(I) = strProd
                    Next
                    strdbNota.dQtItens = vLBruto

                    strdbNota.dVlBrt = dtotal
                    strdbNota.dVlDsc = VdcDescrizos
                    strdbNota.dVlLiq = dIcms
                    strdbNota.dQtPrd = strProduto.Count
                    strdbNota.sNrNota = sNfe

                    strdbNota.sDtSai = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))
                    strdbNota.sDsFanta = strcliente.sDscRazao
                    strdbNota.sNrCpf = strcliente.sNroCnpj

                    strdbNota.sDsEnd = strcliente.sDscEndereco
                    strdbNota.sDsBair = strcliente.sBairro
                    strdbNota.sNrCep = strcliente.sNroCep
                    strdbNota.sDsMunic = strcliente.sMunicipio
                    strdbNota.sNrFone = strcliente.sNroTel
                    strdbNota.sCdUf = strcliente.sUF
                    strdbNota.dVlFret = 0
                    strdbNota.sDtParc = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))

                    strdbNota.dQtParc = 1
                    strdbNota.dVlParc = CDec(strdbNota.dVlLiq)
                    strdbNota.dNrPerio = 1

                    'grava
                    strdbNota.sDtEmis = objDATA.DToS(CDate(drEmpresa.Item("DTA_FATURAMENTO")))

                    strdbNota.sCdMaq = sCodMaq
                    strdbNota.dQtPrd = strProduto.Count
                    strdbNota.sNrPerio = String.Empty
                    strdbNota.sNaturez = sCodNatureza
                    strdbNota.sNrVenda = String.Empty
                    strdbNota.sOperacao = sOperacao

                End If

            End If
            ' A return code still Nothing becomes an empty string, so the comparison below cannot
            ' fail on Nothing.
            strdbNota.sCodRetorno = If(strdbNota.sCodRetorno, "").ToString

            ' The caller's ByRef list is replaced only when installments were read and the return
            ' code is "1". Otherwise it is left as passed in.
            If Not strFaturas Is Nothing AndAlso strdbNota.sCodRetorno = "1" Then
                strFatura = strFaturas
            End If

        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose message starts with "Erro Lernfe"
            ' followed by the original message.
            Throw New Exception("Erro Lernfe" & vbNewLine & ex.Message)
        Finally
            ' Runs on success and on error, so the file handle is released in both cases.
            If Not drFS Is Nothing Then drFS.Close()
            If Not srdr Is Nothing Then srdr.Close()
        End Try
        ' When the path does not exist and is not empty, the record returned has only the return
        ' code filled, as an empty string.
        Return strdbNota
    End Function
End Class
