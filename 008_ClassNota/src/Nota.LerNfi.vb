' Two shared helpers of Nota handle fixed-width note text. LerNfi opens a file, takes the first
' line that is longer than 25 characters and does not start with "__", and slices it at fixed
' offsets into a new Db_Nota. It also pulls the emission date from drEmpresa and blanks many
' fields with DBNull. MontaDestEmit appends a recipient record and an issuer block to the caller's
' text, reading issuer overrides from online.ini. Both rethrow any failure as a plain Exception
' whose message is prefixed with the routine's name.
Imports System.IO
Imports Auxiliares.Publicas


Partial Public Class Nota


    ''' <summary>
    ''' Returns a Db_Nota filled from one data line of sArquivo. When the file does not exist, the
    ''' result is a freshly constructed Db_Nota with no fields read from any file.
    ''' </summary>
    Private Shared Function LerNfi(ByVal sArquivo As String, ByVal sCodNatureza As String) As Db_Nota
        Dim fleNFI As FileStream = Nothing
        Dim wdoNFI As StreamReader = Nothing
        Dim sLinha As String = String.Empty
        Dim dParcela As Decimal = 0

        Try
            ' DBNull.Value is held in an Object so it can be assigned to the many fields cleared
            ' at the end of the With block, giving them DBNull instead of empty text.
            Dim vDbNull As Object = DBNull.Value
            LerNfi = New Db_Nota
            '
            If File.Exists(sArquivo) Then
                ' The FileStream constructor that takes only a mode asks for read and write
                ' access.
                fleNFI = New FileStream(sArquivo, FileMode.Open)
                wdoNFI = New StreamReader(fleNFI)
                '
                While Not wdoNFI.EndOfStream
                    sLinha = wdoNFI.ReadLine
                    '
                    '   Item da Nota
                    '
                    If sLinha.Length > 25 Then
                        ' Lines starting with "__" are passed over; only the first line that
                        ' qualifies is parsed, because the Exit While below stops the loop after
                        ' it.
                        If sLinha.Substring(0, 2) <> "__" Then
                            With LerNfi
                                '
                                .sNrNota = sLinha.Substring(0, 6)                               '   Numero Do Item
                                ' Nine digits with three implied decimals, e.g. "000002500" gives
                                ' 2.5.
                                .dQtItens = CDec(Val(sLinha.Substring(6, 9)) / 1000)            '   Qtd Itens
                                ' Money fields carry two implied decimals, e.g. "000000012345"
                                ' gives 123.45.
                                .dVlBrt = CDec(Val(sLinha.Substring(15, 12)) / 100)             '   Valor Bruto
                                .dVlDsc = CDec(Val(sLinha.Substring(27, 12)) / 100)             '   Valor Desconto
                                .dVlLiq = CDec(Val(sLinha.Substring(39, 12)) / 100)             '   Valor Liquido
                                .dQtPrd = Val(sLinha.Substring(51, 3))                          '   Codigo do Item
                                .sDtSai = objDATA.DToS(objDATA.CToD(sLinha.Substring(55, 10)))  '   Data de Saida
                                .sDsFanta = sLinha.Substring(65, 30)                            '   Nome Fantasia
                                ' Dots, dashes and slashes are removed from the 20-character
                                ' document field, and the remainder is passed to objSTR.PadL with
                                ' width 14 and a space.
                                .sNrCpf = objSTR.PadL(sLinha.Substring(95, 20).Replace(".", "").Replace("-", "").Replace("/", ""), 14, " "c) '   CNPJ/CPF
                                .sDsEnd = sLinha.Substring(115, 30)                             '   Endereço
                                .sDsBair = sLinha.Substring(145, 20)                            '   Bairro
                                .sNrCep = objSTR.PadL(sLinha.Substring(165, 9).Replace("-", ""), 8, " "c)  '   CEP
                                .sDsMunic = sLinha.Substring(174, 30)                           '   Municipio
                                .sNrFone = sLinha.Substring(204, 15)                            '   Fone/Fax
                                .sCdUf = sLinha.Substring(219, 2)                               '   UF
                                .dVlFret = CDec(Val(sLinha.Substring(221, 12)) / 100)           '   Valor do Frete
                                .sDtParc = objDATA.DToS(objDATA.CToD(sLinha.Substring(233, 10)))    '   Dta 1 Parcela
                                ' The three digits are first read as hundredths. If the result is
                                ' below 1, it is scaled back up: "003" gives 0.03, then 3. A value
                                ' such as "150" stays 1.5.
                                .dQtParc = CDec(Val(sLinha.Substring(243, 3)) / 100)            '   Qtd Parcelas
                                If .dQtParc < 1 Then .dQtParc = .dQtParc * 100          '   Qtd Parcelas

                                '13/11/2024
                                If CBool(.sNaturez = "E" AndAlso Val(.sTrFrpc) = 2 OrElse Val(.sTrFrpc) = 1 AndAlso (.sNaturez = "V" OrElse .sNaturez = "S")) Then
                                    ' When the test holds, freight is folded into the instalments.
                                    ' Otherwise dParcela stays 0.
                                    dParcela = .dVlFret
                                End If

                                ' Example with freight included: freight 10.00, net 90.00 and 2
                                ' instalments give 50.00 each. Without freight, the result is
                                ' 45.00.
                                .dVlParc = (dParcela + .dVlLiq) / .dQtParc           '   Valor da Parcela
                                ' The last slice reads up to offset 249. A qualifying line shorter
                                ' than that makes Substring throw, which the Catch wraps.
                                .dNrPerio = Val(sLinha.Substring(246, 3))           '   Numero do Periodo
                                ' The emission date comes from the shared drEmpresa row, not from
                                ' the file.
                                .sDtEmis = objDATA.DToS(drEmpresa("DTA_FATURAMENTO"))
                                .sCdMaq = "0"                                       '   Codigo Maquina
                                '
                                .dQtPrd = 0
                                .dTrPbrut = 0
                                .dTrPliq = 0
                                .dTrQtde = 0
                                .sNrPerio = vDbNull
                                .sChacesso = vDbNull
                                .sDadAdic1 = vDbNull
                                .sDadAdic2 = vDbNull
                                .sDadAdic3 = vDbNull
                                ' The nature is overwritten with the caller's argument after the
                                ' freight test above has already run.
                                .sNaturez = sCodNatureza
                                .sNrVenda = vDbNull
                                .sNtfMod = vDbNull
                                .sNtfSer = vDbNull
                                .sTrCgcpf = vDbNull
                                .sTrDest = vDbNull
                                .sTrEnder = vDbNull
                                .sTrEspec = vDbNull
                                .sTrFrpc = vDbNull
                                .sTrIes = vDbNull
                                .sTrMarca = vDbNull
                                .sTrMunic = vDbNull
                                .sTrNum = vDbNull
                                .sTrPlaca = vDbNull
                                .sTrRazSc = vDbNull
                                .sTrUfCar = vDbNull
                            End With
                            '
                            Exit While
                        End If
                    End If
                End While
                '
                '   Foi Impressa Corretamente ?
                '
                If fleNFI Is Nothing Then
                    Throw New Exception("LerNfi" & vbNewLine & "A Nota Não Foi Impressa Corretamente !")
                End If
            End If
            '
            Exit Function
        Catch ex As Exception
            ' Every failure, including parse and Substring errors, is rethrown as a generic
            ' Exception. Only the message survives, prefixed with "Erro LerNfi".
            Throw New Exception("Erro LerNfi" & vbNewLine & ex.Message)
        Finally
            ' The Finally block also runs after Exit Function. The reader is closed first, and the
            ' stream is closed separately for the case where the reader was never created.
            If Not IsNothing(wdoNFI) Then wdoNFI.Close()
            If Not IsNothing(fleNFI) Then fleNFI.Close()
        End Try
    End Function


    ''' <summary>
    ''' Appends to sArquivo, passed ByRef. Null-filling and the ini overrides change the caller's
    ''' strCliente and strLoja too, since both are passed ByRef.
    ''' </summary>
    Private Shared Sub MontaDestEmit(ByRef sArquivo As String, ByRef strCliente As NotaCliente, ByRef strLoja As NotaCliente, sUsuario As String)
        Try
            ' Each null text field becomes empty so that the Trim and PadR calls below always
            ' receive a string.
            If strCliente.sBairro Is Nothing Then strCliente.sBairro = String.Empty
            If strCliente.sComplemento Is Nothing Then strCliente.sComplemento = String.Empty
            If strCliente.sDependente Is Nothing Then strCliente.sDependente = String.Empty
            If strCliente.sDscEndereco Is Nothing Then strCliente.sDscEndereco = String.Empty
            If strCliente.sDscEstadual Is Nothing Then strCliente.sDscEstadual = String.Empty
            If strCliente.sDscRazao Is Nothing Then strCliente.sDscRazao = String.Empty
            If strCliente.sEmail Is Nothing Then strCliente.sEmail = String.Empty
            If strCliente.sMunicipio Is Nothing Then strCliente.sMunicipio = String.Empty
            If strCliente.sNroCep Is Nothing Then strCliente.sNroCep = String.Empty
            If strCliente.sNroCnpj Is Nothing Then strCliente.sNroCnpj = String.Empty
            If strCliente.sNroDDD Is Nothing Then strCliente.sNroDDD = String.Empty
            ' A missing house number defaults to "S/N", which ends up after the comma in the
            ' address field.
            If strCliente.sNroImovel Is Nothing Then strCliente.sNroImovel = "S/N"
            If strCliente.sNroTel Is Nothing Then strCliente.sNroTel = String.Empty
            If strCliente.sUF Is Nothing Then strCliente.sUF = String.Empty
            If strCliente.sFlagCliente Is Nothing Then strCliente.sFlagCliente = String.Empty
            If strCliente.sCodCliente Is Nothing Then strCliente.sCodCliente = String.Empty
            If strCliente.sCodSuframa Is Nothing Then strCliente.sCodSuframa = String.Empty
            '
            strCliente.sNroCelular = If(strCliente.sNroCelular, "")
            ' With no landline, the mobile number is used. If that is empty as well, the area code
            ' is cleared so the phone field does not hold a bare DDD.
            If strCliente.sNroTel = String.Empty Then
                strCliente.sNroTel = strCliente.sNroCelular
                '
                If strCliente.sNroDDD <> String.Empty AndAlso strCliente.sNroTel = String.Empty Then
                    strCliente.sNroDDD = ""
                End If
            End If
            '
            '   Monta o Destinatario da Nota de Saida
            '
            sArquivo &= "01" &
                objSTR.PadR(Trim(strCliente.sDscRazao), 50, " "c) & objSTR.PadR(Trim(strCliente.sNroCnpj), 18, " "c) &
                objSTR.PadR(Trim(strCliente.sDscEndereco) & ", " & Trim(strCliente.sNroImovel), 40, " "c) & objSTR.PadR(Trim(strCliente.sBairro), 20, " "c) &
                objSTR.PadR(Trim(strCliente.sNroCep), 8, " "c) & objSTR.PadR(Trim(strCliente.sMunicipio), 20, " "c) &
                objSTR.PadR(Trim(strCliente.sNroDDD) & " " & Trim(strCliente.sNroTel), 14, " "c) &
                objSTR.PadR(Trim(strCliente.sUF), 2, " "c) & objSTR.PadR(Trim(strCliente.sDscEstadual), 18, " "c) &
                objSTR.PadR(Trim(strCliente.sDependente), 45, " "c)
            '
            '   Monta o Emitente da Nota de Saida
            '   Os dados do emitente presentes no online.ini substituem os dados da loja
            '
            If strLoja.sBairro Is Nothing Then strLoja.sBairro = String.Empty
            ' The store gets the same null-filling as the client, before any ini overrides are
            ' applied.
            If strLoja.sComplemento Is Nothing Then strLoja.sComplemento = String.Empty
            If strLoja.sDependente Is Nothing Then strLoja.sDependente = String.Empty
            If strLoja.sDscEndereco Is Nothing Then strLoja.sDscEndereco = String.Empty
            If strLoja.sDscEstadual Is Nothing Then strLoja.sDscEstadual = String.Empty
            If strLoja.sDscRazao Is Nothing Then strLoja.sDscRazao = String.Empty
            If strLoja.sEmail Is Nothing Then strLoja.sEmail = String.Empty
            If strLoja.sMunicipio Is Nothing Then strLoja.sMunicipio = String.Empty
            If strLoja.sNroCep Is Nothing Then strLoja.sNroCep = String.Empty
            If strLoja.sNroCnpj Is Nothing Then strLoja.sNroCnpj = String.Empty
            If strLoja.sNroDDD Is Nothing Then strLoja.sNroDDD = String.Empty
            If strLoja.sNroImovel Is Nothing Then strLoja.sNroImovel = "S/N"
            If strLoja.sNroTel Is Nothing Then strLoja.sNroTel = String.Empty
            If strLoja.sUF Is Nothing Then strLoja.sUF = String.Empty
            If strLoja.sFlagCliente Is Nothing Then strLoja.sFlagCliente = String.Empty
            If strLoja.sCodCliente Is Nothing Then strLoja.sCodCliente = String.Empty
            '
            Dim sRetCli As String = ""
            Dim sItem As String = ""
            Dim sRetLoja As String = ""
            ' The file is looked up in the process's current directory. Calling VarInis with a
            ' Nothing key returns the section's key names separated by Chr(0), and the loop walks
            ' them by occurrence count.
            If objINI.VarInis("NFe Emitente DSV", Nothing, sRetCli, Path.Combine(CurDir(), "online.ini"), "R") Then
                If Not String.IsNullOrEmpty(sRetCli) Then
                    For iItem As Integer = 1 To objSTR.Occurs(sRetCli, Chr(0))
                        sItem = objSTR.RetString(sRetCli, Chr(0), iItem)
                        ' The value is reset before each read, so a key that yields nothing cannot
                        ' reuse the previous key's value.
                        sRetLoja = ""
                        objINI.VarInis("NFe Emitente DSV", sItem, sRetLoja, Path.Combine(CurDir(), "online.ini"), "R")
                        '
                        Select Case sItem.Trim.ToUpper
                            ' Keys are matched after Trim and ToUpper, so case and surrounding
                            ' spaces in the ini file do not matter. Unlisted keys are ignored.
                            Case "DSCRAZAO" : strLoja.sDscRazao = sRetLoja
                            Case "NROCNPJ" : strLoja.sNroCnpj = sRetLoja
                            Case "DSCENDERECO" : strLoja.sDscEndereco = sRetLoja
                            Case "NROIMOVEL" : strLoja.sNroImovel = sRetLoja
                            Case "BAIRRO" : strLoja.sBairro = sRetLoja
                            Case "NROCEP" : strLoja.sNroCep = sRetLoja
                            Case "MUNICIPIO" : strLoja.sMunicipio = sRetLoja
                            Case "NRODDD" : strLoja.sNroDDD = sRetLoja
                            Case "NROTEL" : strLoja.sNroTel = sRetLoja
                            Case "UF" : strLoja.sUF = sRetLoja
                            Case "DSCESTADUAL" : strLoja.sDscEstadual = sRetLoja
                            ' CRT is stored on strLoja but is not written into the issuer block
                            ' below.
                            Case "CRT" : strLoja.CRT = sRetLoja
                        End Select
                    Next iItem
                End If
            End If
            '
            sArquivo &= objSTR.PadR(Trim(strLoja.sDscRazao), 50, " "c) & objSTR.PadR(Trim(strLoja.sNroCnpj), 18, " "c) &
                objSTR.PadR(Trim(strLoja.sDscEndereco) & ", " & Trim(strLoja.sNroImovel), 40, " "c) & objSTR.PadR(Trim(strLoja.sBairro), 20, " "c) &
                objSTR.PadR(Trim(strLoja.sNroCep), 8, " "c) & objSTR.PadR(Trim(strLoja.sMunicipio), 20, " "c) &
                objSTR.PadR(Trim(strLoja.sNroDDD) & " " & Trim(strLoja.sNroTel), 14, " "c) &
                objSTR.PadR(Trim(strLoja.sUF), 2, " "c) & objSTR.PadR(Trim(strLoja.sDscEstadual), 18, " "c) & vbNewLine
        Catch ex As Exception
            ' Errors are rewrapped with the routine's name, and only the message is kept.
            Throw New Exception("MontaDestEmit - " & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
