' Reads the key=value return files produced for an electronic invoice and copies their fields into
' a Db_Nota. LerNfe streams the file line by line and picks the handler by the first two
' characters of each record. For callers "A" or "S" it also takes the invoice totals from the
' file. When no totals arrive, it builds them from the product list, then adds customer data,
' dates and the caller's codes. LerNFeCTG reads the whole file at once, keeps only the return
' code, key, protocol and message, and writes them into the caller's Db_Nota. Both routines
' rethrow any failure as a new Exception whose message names the routine.
Imports System.IO
#Region "Using..."
Imports System.Data.SqlClient
Imports Conexao.SMConexao


Imports System.Windows.Forms
Imports System.Text

Imports Almevik.Produto
Imports Auxiliares.Publicas
Imports SelecionaCfop.SelecionarCFOP

Imports System.Math

Imports PDVVUF
Imports TorneRia

#End Region
Partial Public Class Nota

#Region "Leitura dos arquivos retorno"
    ''' <summary>
    ''' Returns a new Db_Nota built from sArquivo, oProdUnificado and strcliente. strFatura is
    ''' replaced only when the file yields installments and the return code is "1"; otherwise the
    ''' caller's list is left as it was. sQuemChama decides whether totals are read from the file.
    ''' </summary>
    Private Shared Function LerNfe(sQuemChama As String, sArquivo As String,
                                   oProdUnificado As List(Of NotaProduto),
                                   strcliente As NotaCliente, ByRef strFatura As List(Of Fatura),
                                   sNfe As String, sCodNatureza As String, sOperacao As String, sCodMaq As String
                                  ) As Db_Nota
        Dim strNota As Db_Nota
        Dim faturas As List(Of Fatura)
        Dim Stream As FileStream = Nothing
        Dim r As StreamReader = Nothing
        ' Each of these three starts as an empty string.
        Dim sRegistro As String = New String(CType(String.Empty, Char()))
        Dim Campo As String = New String(CType(String.Empty, Char()))
        Dim Valor As String = New String(CType(String.Empty, Char()))
        strNota = New Db_Nota
        faturas = Nothing

        Try
            ' These accumulators are filled before the file is opened so they can stand in for
            ' totals that the return file does not carry.
            Dim iQtdeItens As Decimal = 0
            Dim dVlrBrt As Decimal = 0
            Dim dVlrDesc As Decimal = 0
            Dim dVlrLiq As Decimal = 0
            Dim bAtualizaTotais As Boolean = False
            If oProdUnificado IsNot Nothing AndAlso oProdUnificado.Count > 0 Then
                'Pro bypass o percentual dos itens
                For Each item In oProdUnificado
                    ' Gross is quantity times unit price, and net is gross minus the four discount
                    ' fields. For example, 2 units at 10.00 with 1.50 of discounts give a gross of
                    ' 20.00, a discount of 1.50 and a net of 18.50.
                    iQtdeItens += item.dQtde
                    dVlrBrt += (item.dQtde * item.dVlrUnit)
                    dVlrDesc += (item.dDesc1 + item.dDesc2 + item.dDesc3 + item.dDescCx)
                    dVlrLiq += ((item.dQtde * item.dVlrUnit) - (item.dDesc1 + item.dDesc2 + item.dDesc3 + item.dDescCx))
                Next
            End If

            ' A missing file is not an error here: parsing is skipped, and the product-based
            ' totals below can still be applied.
            If File.Exists(sArquivo) Then
                'Lê o arquivo de retorno
                Stream = New FileStream(sArquivo, FileMode.Open)
                ' Encoding.Default reads the file with the system's ANSI code page rather than
                ' UTF-8.
                r = New StreamReader(Stream, Encoding.Default)

                ' A missing caller code becomes "G", which takes no part in the totals block
                ' further down.
                If sQuemChama Is Nothing Then sQuemChama = "G"
                Do While r.EndOfStream = False
                    sRegistro = r.ReadLine()
                    If sRegistro.Length > 0 Then
                        ' Prefixes 00, 01, 02 and 10 are matched but ignored. Only 09, 15 and 30
                        ' store anything in this first pass.
                        Select Case sRegistro.Substring(0, 2)
                            Case "00"
                            Case "01"
                            Case "02"
                            Case "09"
                                ' The text before "=" is the field name and the text after it is
                                ' the value.
                                Campo = objSTR.RetString(sRegistro, "=", 1)
                                Valor = objSTR.RetString(sRegistro, "=", 2)
                                strNota.sCodRetorno = Trim(Valor)
                            Case "10"
                            Case "15"
                                ' A "15" record carries a named field such as "15GNFE_12"; the
                                ' prefix is removed before the name is matched.
                                Campo = objSTR.RetString(sRegistro, "=", 1)

                                'Retira o '15' do inicio do campo
                                If Campo.Substring(0, 2) = "15" Then Campo = Campo.Replace("15", "")

                                Valor = objSTR.RetString(sRegistro, "=", 2)
                                ' Names are compared in upper case, so the file may write them in
                                ' any case.
                                Select Case Campo.ToUpper
                                    Case "GNFE_12" : strNota.sChacesso = Valor
                                    Case "GNFE_23" : strNota.sCodRetornoInvoicy = Valor
                                    Case "GNFE_46" : strNota.sCodRetornoSit = Valor
                                    Case "GNFE_48" : strNota.sNro_Protocolo = Valor
                                    Case "GNFE_99"
                                    Case "NFSERIE" : strNota.sNtfSer = Trim(Valor)
                                    Case "NFMODELO" : strNota.sNtfMod = Trim(Valor)

                                    Case "TRARAZAOSOCIAL" : strNota.sTrRazSc = Trim(Valor)
                                    Case "TRAPLACAVEICULO" : strNota.sTrPlaca = Trim(Valor)
                                    Case "TRAUFVEICULO" : strNota.sTrUfCar = Trim(Valor)
                                    Case "TRACNPJ" : strNota.sTrCgcpf = Trim(Valor)
                                    Case "TRAENDERECO" : strNota.sTrEnder = Trim(Valor)
                                    Case "TRAMUNICIPIO" : strNota.sTrMunic = Trim(Valor)
                                    Case "TRAUFDESTINO" : strNota.sTrDest = Trim(Valor)
                                    Case "TRAINSCRICAO" : strNota.sTrIes = Trim(Valor)
                                    ' Val stops at the first character that is not part of a
                                    ' number and returns 0 for text with no number, so bad values
                                    ' become 0 instead of raising.
                                    Case "TRAQUANTIDADE" : strNota.dTrQtde = Val(Trim(Valor))
                                    Case "TRAESPECIE" : strNota.sTrEspec = Trim(Valor)
                                    Case "TRAMARCA" : strNota.sTrMarca = Trim(Valor)
                                    Case "TRANUMERO" : strNota.sTrNum = Trim(Valor)

                                    ' The weights are stored in the file as whole numbers and
                                    ' divided by 1000 here; for example, "12500" becomes 12.5.
                                    Case "TRAPESOBRUTO" : strNota.dTrPbrut = Val(Trim(Valor)) / 1000
                                    Case "TRAPESOLIQUIDO" : strNota.dTrPliq = Val(Trim(Valor)) / 1000
                                    ' The freight value is divided by 100, so "4590" becomes
                                    ' 45.90.
                                    Case "TRAVALORFRETE" : strNota.dTrFrete = Val(Trim(Valor)) / 100
                                    Case "TRAFRETEPORCONTA" : strNota.sTrFrpc = Trim(Valor)
                                    Case "TRADADOSADIC1" : strNota.sDadAdic1 = Trim(Valor)
                                    Case "TRADADOSADIC2" : strNota.sDadAdic2 = Trim(Valor)
                                    Case "TRADADOSADIC3" : strNota.sDadAdic3 = Trim(Valor)

                                    Case "FAT"
                                    Case "FATGRUPO"

                                    ' Each FATDETALHE record adds one installment. The value is
                                    ' split on "|": part 1 is the installment number, part 3 the
                                    ' due date and part 4 the amount divided by 100. Part 2 is not
                                    ' read.
                                    Case "FATDETALHE"
                                        Dim strfaturaaux As New Fatura

                                        Valor = objSTR.RetString(sRegistro, "=", 2)
                                        If Not Valor.Trim = String.Empty Then
                                            ' The list is created only when the first non-empty
                                            ' detail arrives, so a file without installments
                                            ' leaves faturas as Nothing.
                                            If faturas Is Nothing Then faturas = New List(Of Fatura)

                                            ' The loop runs from zero up to the count that
                                            ' objSTR.Occurs returns for "|" in the value. Fields
                                            ' the loop never reaches keep their default values in
                                            ' the new Fatura.
                                            For iNum = 0 To objSTR.Occurs(Valor, "|")
                                                Select Case iNum
                                                    Case 0
                                                        strfaturaaux.iParcela = CInt(objSTR.RetString(Valor, "|", iNum + 1))
                                                    Case 2 : strfaturaaux.sDtaVenc = objSTR.RetString(Valor, "|", iNum + 1)
                                                    Case 3
                                                        ' CDec throws on text that is not numeric; the outer
                                                        ' Catch rewraps that error. For example, "12345"
                                                        ' becomes 123.45.
                                                        strfaturaaux.dValor = CDec(objSTR.RetString(Valor, "|", iNum + 1))
                                                        strfaturaaux.dValor = strfaturaaux.dValor / 100
                                                End Select
                                            Next

                                            faturas.Add(strfaturaaux)
                                        End If

                                    Case "XMLINVOICY" : strNota.XMLInvoicy = Valor
                                End Select
                            ' A "30" record holds the message text, and only the last one read is
                            ' kept.
                            Case "30"
                                Campo = objSTR.RetString(sRegistro, "=", 1)
                                Valor = objSTR.RetString(sRegistro, "=", 2)
                                strNota.sMensagem = Trim(Valor)
                        End Select

                        ''Carrega os totais-------------------------------------------------------------------------------------------------------------------------------
                        If sQuemChama = "A" OrElse sQuemChama = "S" Then
                            Select Case sRegistro.Substring(0, 2)
                                Case "15"
                                    Campo = objSTR.RetString(sRegistro, "=", 1)
                                    Valor = objSTR.RetString(sRegistro, "=", 2)

                                    'Retira o '15' do inicio do campo
                                    If Campo.Substring(0, 2) = "15" Then Campo = Campo.Substring(2)

                                    Select Case Campo.Trim.ToUpper

                                        '-------------------------------------------
                                        Case "VNF"
                                            ' Finding VNF marks the totals as coming from the
                                            ' file, which stops the product-based totals below
                                            ' from overwriting them.
                                            bAtualizaTotais = True

                                            ' Each total from objAUX.IXROVELStrToInt64 is divided
                                            ' by 10000 and then rounded to two decimals. For
                                            ' example, 1234567 becomes 123.4567 and then 123.46.
                                            strNota.dVlLiq = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlLiq = Round(strNota.dVlLiq, 2)
                                        Case "VPROD_TTLNFE"
                                            strNota.dVlBrt = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlBrt = Round(strNota.dVlBrt, 2)
                                        Case "VICMS_TTLNFE"
                                            strNota.dVlIcms = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlIcms = Round(strNota.dVlIcms, 2)
                                        Case "VFRETE_TTLNFE"
                                            strNota.dVlFret = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlFret = Round(strNota.dVlFret, 2)
                                        Case "VST_TTLNFE"
                                            strNota.dVlrSubst = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlrSubst = Round(strNota.dVlrSubst, 2)
                                        Case "VOUTRO_TTLNFE"
                                            strNota.dVlOutros = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlOutros = Round(strNota.dVlOutros, 2)
                                        Case "VIPI_TTLNFE"
                                            strNota.dVlIpi = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlIpi = Round(strNota.dVlIpi, 2)
                                        ' VIPIDEVOL_TTTLNFE and VICMSDESON_TTLNFE are recognised
                                        ' but not stored.
                                        Case "VIPIDEVOL_TTTLNFE"
                                        Case "VFCPST_TTLNFE"
                                            strNota.dVlFCP = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlFCP = Round(strNota.dVlFCP, 2)
                                        Case "VDESC_TTLNFE"
                                            strNota.dVlDsc = objAUX.IXROVELStrToInt64(Valor) / 10000
                                            strNota.dVlDsc = Round(strNota.dVlDsc, 2)
                                        Case "VICMSDESON_TTLNFE"

                                    End Select
                            End Select
                        End If
                    End If
                Loop
            End If

            '-----------------------------------------------------------------------------------------------
            'Só para pegar os totais
            If oProdUnificado IsNot Nothing AndAlso oProdUnificado.Count > 0 Then
                ' An empty path also enters this block, so a caller can get totals built from
                ' products alone without any file.
                If File.Exists(sArquivo) OrElse sArquivo = String.Empty Then
                    ' The item count is always taken from the products, even when the file
                    ' supplied the money totals.
                    strNota.dQtItens = iQtdeItens

                    'Atualiza somente se não veio a coluna A ou S do arquivo de retorno
                    If Not bAtualizaTotais Then
                        strNota.dVlBrt = dVlrBrt
                        strNota.dVlDsc = dVlrDesc
                        strNota.dVlLiq = dVlrLiq

                        'Soh pra nao aparecer no mapa, jah que nao emite NF por cupom fiscal
                        strNota.dVlFret = Nothing
                    End If

                    ' Invoice number, dates, customer and codes come from the parameters and
                    ' drEmpresa, not from the file. When they are filled, they override anything
                    ' the file may have set for the same fields.
                    strNota.sNrNota = sNfe

                    ' drEmpresa("DTA_FATURAMENTO") must hold something CDate can convert, or the
                    ' Catch below rewraps the error.
                    strNota.sDtSai = objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))

                    'Do DANFE
                    strNota.sDsFanta = strcliente.sDscRazao
                    strNota.sNrCpf = strcliente.sNroCnpj
                    strNota.sDsEnd = strcliente.sDscEndereco
                    strNota.sDsBair = strcliente.sBairro
                    strNota.sNrCep = strcliente.sNroCep
                    strNota.sDsMunic = strcliente.sMunicipio
                    strNota.sNrFone = strcliente.sNroTel
                    strNota.sCdUf = strcliente.sUF

                    ' A single installment is recorded, due on the billing date and worth the full
                    ' net value. That net value is the one from the file or the product-based one,
                    ' whichever was set above.
                    strNota.sDtParc = objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))
                    strNota.dQtParc = 1
                    strNota.dVlParc = strNota.dVlLiq
                    strNota.dNrPerio = 1
                    strNota.sDtEmis = objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))
                    strNota.sCdMaq = sCodMaq

                    strNota.dQtPrd = Nothing
                    strNota.sNrPerio = String.Empty
                    strNota.sNaturez = sCodNatureza

                    strNota.sNrVenda = String.Empty
                    strNota.sOperacao = sOperacao
                End If
            End If

            ' Concatenating with "" turns a missing return code into an empty string, so the
            ' comparison below never meets Nothing.
            strNota.sCodRetorno = (strNota.sCodRetorno & "").ToString

            If faturas IsNot Nothing AndAlso strNota.sCodRetorno = "1" Then strFatura = faturas
        Catch ex As Exception
            ' Any failure loses its original stack trace; only the message text is carried into
            ' the new exception.
            Throw New Exception("Erro Lernfe" & vbNewLine & ex.Message)
        Finally
            ' The FileStream and StreamReader are closed on both success and failure.
            If Stream IsNot Nothing Then Stream.Close()
            If r IsNot Nothing Then r.Close()
        End Try

        Return strNota
    End Function

    ''' <summary>
    ''' Only return-code, key, protocol and message records are read. Each value is written into the
    ''' Db_Nota the caller passes in, and fields the file lacks keep their existing values. The
    ''' match is on the full name before "=", so "15GNFE_12" must appear exactly, in any case.
    ''' </summary>
    Private Shared Sub LerNFeCTG(sArquivo As String, ByRef strDadosNota As DadosNota, ByRef strNota As Db_Nota)
        Dim _arquivoITG() As String
        Dim sCampo As String

        Try

            ' ReadAllLines throws when the file is missing, and the Catch below rewraps that as a
            ' LerNFeCTG error.
            _arquivoITG = IO.File.ReadAllLines(sArquivo)
            If _arquivoITG IsNot Nothing AndAlso _arquivoITG.Count > 0 Then
                For Each _linha In _arquivoITG
                    ' Blank lines are skipped. The name is trimmed and upper-cased before
                    ' matching, while the stored values are kept as written, except the return
                    ' code and message, which are trimmed.
                    If _linha.Trim <> String.Empty Then
                        sCampo = objSTR.RetString(_linha, "=", 1).Trim.ToUpper
                        Select Case sCampo
                            Case "09"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sCodRetorno = Trim(sCampo)
                            Case "15GNFE_12"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sChacesso = sCampo
                            Case "15GNFE_23"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sCodRetornoInvoicy = sCampo
                            Case "15GNFE_46"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sCodRetornoSit = sCampo
                            Case "15GNFE_48"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sNro_Protocolo = sCampo
                            Case "30"
                                sCampo = objSTR.RetString(_linha, "=", 2)
                                strNota.sMensagem = Trim(sCampo)
                        End Select
                    End If
                Next
            End If

        Catch ex As Exception
            ' Only the message is kept, prefixed with the routine name.
            Throw New Exception("LerNFeCTG: " & ex.Message)
        End Try
    End Sub

#End Region


End Class
