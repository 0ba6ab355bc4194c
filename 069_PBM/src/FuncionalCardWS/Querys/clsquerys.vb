' Builds GraphQL request text as plain strings: a token mutation from the configured login, a
' transaction query, a pre-authorized sale confirmation and an invoice-code update. Every string
' value passes through QuotedStr with False. Each sale request picks its store code the same way:
' a fixed literal when the configured URL contains "stores-hml", otherwise the company's nro_cnpj.
' Sales_confirmPreAuthorizedSale gets its product array from GetProdutos, and
' Sales_updateInvoiceCode gets its protocol from GetProtocolo.
Namespace FuncionalCardWS.Querys
    Public Class clsquerys

        Public Shared Function createToken() As String
            createToken = ""
            createToken &= "mutation {" & vbCrLf
            ' Login and password come from the shared clsFuncionalCardWS.WC configuration, so that
            ' configuration must be loaded before this is called. Only the token field is
            ' requested back.
            createToken &= "   createToken(" & vbCrLf & "      login: " & Auxiliares.Publicas.objSTR.QuotedStr(clsFuncionalCardWS.WC._strWSCfg.sUsuario, False) & vbCrLf & "      password: " & Auxiliares.Publicas.objSTR.QuotedStr(clsFuncionalCardWS.WC._strWSCfg.sSenha, False) & vbCrLf & "   )" & vbCrLf
            createToken &= "   {token}" & vbCrLf
            createToken &= "}"
        End Function

        Public Shared Function Sales_transaction(ByVal strPar As ClassPBM.Solicitacao) As String
            Dim sCPFBenef As String = ""

            Dim sCnpjEmpresa As String = ""
            Dim sDataAutorizacao As String = ""

            ' A plain substring test on the configured URL decides between the fixed store code
            ' and the company's CNPJ.
            If clsFuncionalCardWS.WC._strWSCfg.sURL.IndexOf("stores-hml") > -1 Then
                sCnpjEmpresa = "00000000000010" 'Deve ser Carimbado
            Else
                sCnpjEmpresa = Auxiliares.Publicas.drEmpresa.Item("nro_cnpj").ToString
            End If

            ' In the custom format, T and Z are copied literally; the time is written as the
            ' DateTime holds it, e.g. 14:30:05 renders as "T14:30:05Z".
            sDataAutorizacao = Auxiliares.Publicas.objDATA.CToDT(strPar.strDadosPadrao.sData).ToString("yyyy-MM-ddTHH:mm:ssZ")

            Sales_transaction = ""
            Sales_transaction &= "query {" & vbCrLf
            Sales_transaction &= "   Sales_transaction(" & vbCrLf & "      storeCode: " & Auxiliares.Publicas.objSTR.QuotedStr(sCnpjEmpresa, False) & vbCrLf & "      customerCode: " & Auxiliares.Publicas.objSTR.QuotedStr(sCPFBenef, False) & vbCrLf & "      authorizationID: " & Auxiliares.Publicas.objSTR.QuotedStr(strPar.sNroAutorizacao, False) & vbCrLf & "      createdAt: " & Auxiliares.Publicas.objSTR.QuotedStr(sDataAutorizacao, False) & vbCrLf & "   )" & vbCrLf
            ' In GraphQL, a line starting with # is a comment, so the three trailing status fields
            ' are not requested at the transaction level; they are still requested inside each
            ' product.
            Sales_transaction &= "   {" & vbCrLf & "   createdAt" & vbCrLf & "   authorizationID" & vbCrLf & "   totalValue" & vbCrLf & "   moneyPaidValue" & vbCrLf & "   cardPaidValue" & vbCrLf & "   products    {" & vbCrLf & "      ean" & vbCrLf & "      description" & vbCrLf & "      maxConsumerPrice" & vbCrLf & "      unitPrice" & vbCrLf & "      quantity" & vbCrLf & "      medicalPrescription {" & vbCrLf & "         date" & vbCrLf & "         quantity" & vbCrLf & "         prescriber {" & vbCrLf & "            council" & vbCrLf & "            registerNumber" & vbCrLf & "            stateAbbr" & vbCrLf & "         }" & vbCrLf & "      }" & vbCrLf & "      status" & vbCrLf & "      statusCode" & vbCrLf & "      statusMessage" & vbCrLf & "   }" & vbCrLf & "   #status" & vbCrLf & "   #statusCode" & vbCrLf & "   #statusMessage" & vbCrLf & "   }" & vbCrLf
            Sales_transaction &= "}"
        End Function

        Public Shared Function Sales_confirmPreAuthorizedSale(ByVal strPar As ClassPBM.Recebimento) As String
            Dim sCnpjEmpresa As String = ""
            If clsFuncionalCardWS.WC._strWSCfg.sURL.IndexOf("stores-hml") > -1 Then
                sCnpjEmpresa = "00000000000010" 'Deve ser Carimbado
            Else
                sCnpjEmpresa = Auxiliares.Publicas.drEmpresa.Item("nro_cnpj").ToString
            End If

            Sales_confirmPreAuthorizedSale = ""
            Sales_confirmPreAuthorizedSale &= "mutation {" & vbCrLf
            ' customerCode is taken from the card number in strDadosPadrao, and the GetProdutos
            ' output sits between the square brackets to form the products list.
            Sales_confirmPreAuthorizedSale &= "   Sales_confirmPreAuthorizedSale(" & vbCrLf & "      storeCode: " & Auxiliares.Publicas.objSTR.QuotedStr(sCnpjEmpresa, False) & vbCrLf & "      customerCode: " & Auxiliares.Publicas.objSTR.QuotedStr(strPar.strDadosPadrao.sCartao, False) & vbCrLf & "      authorizationID: " & Auxiliares.Publicas.objSTR.QuotedStr(strPar.sNroAutorizacao, False) & vbCrLf & "      products: " & vbCrLf & "      [" & vbCrLf & GetProdutos(strPar) & "      ]" & vbCrLf & "   )" & vbCrLf
            Sales_confirmPreAuthorizedSale &= "   {" & vbCrLf & "   createdAt" & vbCrLf & "   authorizationID" & vbCrLf & "   totalValue" & vbCrLf & "   moneyPaidValue" & vbCrLf & "   cardPaidValue" & vbCrLf & "   cardBalance" & vbCrLf & "   products" & vbCrLf & "   {" & vbCrLf & "      ean" & vbCrLf & "      description" & vbCrLf & "      quantity" & vbCrLf & "   }" & vbCrLf & "   status" & vbCrLf & "   statusCode" & vbCrLf & "   statusMessage" & vbCrLf & "   receipt" & vbCrLf & "   }" & vbCrLf
            Sales_confirmPreAuthorizedSale &= "}"

        End Function

        Public Shared Function Sales_updateInvoiceCode(ByVal strPar As ClassPBM.Recebimento, ByVal strRetorno As ClassPBM.ConfirmacaoRecebimento) As String
            Dim sDataVenda As String = ""
            Dim sCnpjEmpresa As String = ""
            If clsFuncionalCardWS.WC._strWSCfg.sURL.IndexOf("stores-hml") > -1 Then
                sCnpjEmpresa = "00000000000010" 'Deve ser Carimbado
            Else
                sCnpjEmpresa = Auxiliares.Publicas.drEmpresa.Item("nro_cnpj").ToString
            End If

            sDataVenda = Auxiliares.Publicas.objDATA.CToDT(strPar.strDadosPadrao.sData).ToString("yyyy-MM-ddTHH:mm:ssZ")
            ' saleDate is sent as a date only, "yyyy-MM-dd", converted with CToD.
            sDataVenda = Auxiliares.Publicas.objDATA.CToD(strPar.strDadosPadrao.sData).ToString("yyyy-MM-dd")

            Sales_updateInvoiceCode = ""
            Sales_updateInvoiceCode &= "mutation {" & vbCrLf
            ' invoiceCode is the coupon number, or the access key when the coupon number is empty.
            ' authorizationID comes from the confirmation result, not from strPar.
            Sales_updateInvoiceCode &= "   Sales_updateInvoiceCode(" & vbCrLf &
                                       "      storeCode: " & Auxiliares.Publicas.objSTR.QuotedStr(sCnpjEmpresa, False) & vbCrLf &
                                       "      invoiceCode: " & Auxiliares.Publicas.objSTR.QuotedStr(If(strPar.sNroCupom = String.Empty, strPar.sChaveAcesso, strPar.sNroCupom), False) & vbCrLf &
                                       "      invoiceAuthProtocol: " & Auxiliares.Publicas.objSTR.QuotedStr(GetProtocolo(strPar), False) & vbCrLf &
                                       "      authorizationID: " & Auxiliares.Publicas.objSTR.QuotedStr(strRetorno.sNroAutorizacao, False) & vbCrLf &
                                       "      saleDate: " & Auxiliares.Publicas.objSTR.QuotedStr(sDataVenda, False) & vbCrLf & "   )" & vbCrLf
            Sales_updateInvoiceCode &= "   {" & vbCrLf & "   status" & vbCrLf & "   statusCode" & vbCrLf & "   statusMessage" & vbCrLf & "   }" & vbCrLf
            Sales_updateInvoiceCode &= "}"
        End Function

        ''' <summary>
        ''' Emits one GraphQL object per item in strItemPadrao, each closed on its own line; an
        ''' empty item list yields an empty string and so an empty products list.
        ''' </summary>
        Private Shared Function GetProdutos(ByVal strPar As ClassPBM.Recebimento) As String
            GetProdutos = ""
            Dim medicalPrescription As String
            For Each itm As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
                GetProdutos &= "      {" & vbCrLf
                ' Decimal.ToString follows the current culture, so the comma is swapped for a dot,
                ' e.g. 12,5 becomes 12.5. CInt turns the authorized quantity into a whole number.
                GetProdutos &= "         ean: " & Auxiliares.Publicas.objSTR.QuotedStr(itm.sCodEAN, False) & vbCrLf &
                                "         unitPrice: " & itm.dVlrPrdLiq.ToString.Replace(",", ".") & vbCrLf &
                                "         maxConsumerPrice: " & itm.dVlrPrcAtUnit.ToString.Replace(",", ".") & vbCrLf &
                                "         quantity: " & CInt(itm.dQtdAutorizada.ToString) & vbCrLf

                ' The prescription block is written only when both the prescription date and the
                ' prescriber number are present; otherwise the product goes out without
                ' medicalPrescription.
                If Not String.IsNullOrEmpty(itm.strReceita.sDATARECEITA) AndAlso Not String.IsNullOrEmpty(itm.strReceita.sNUMPRESCRITOR) Then
                    medicalPrescription = ""
                    ' The date must be eight characters: inserting "-" at 4 and then at 7 turns
                    ' "12345678" into "1234-56-78".
                    If Not String.IsNullOrEmpty(itm.strReceita.sDATARECEITA) Then medicalPrescription = itm.strReceita.sDATARECEITA.Insert(4, "-").Insert(7, "-")

                    ' council and registerNumber are written without quotes, so their values must
                    ' already be valid GraphQL literals, such as an enum name or a number.
                    GetProdutos &= "         medicalPrescription: " & vbCrLf &
                                  "         {" & vbCrLf &
                                  "            date: " & Auxiliares.Publicas.objSTR.QuotedStr(medicalPrescription, False) & vbCrLf &
                                  "            quantity: " & CInt(itm.dQtdPrescrita.ToString) & vbCrLf &
                                  "            prescriber: " & vbCrLf &
                                  "            {" & vbCrLf &
                                  "               council: " & itm.strReceita.sTIPOPRESCRITOR & vbCrLf &
                                  "               registerNumber: " & itm.strReceita.sNUMPRESCRITOR & vbCrLf &
                                  "               stateAbbr: " & Auxiliares.Publicas.objSTR.QuotedStr(itm.strReceita.sUFPRESCRITOR, False) & vbCrLf &
                                  "            }" & vbCrLf &
                                  "         }" & vbCrLf
                End If
                GetProdutos &= "      }" & vbCrLf
            Next
        End Function

        Private Shared Function GetProtocolo(ByVal strPar As ClassPBM.Recebimento) As String
            'FONTE .PRG
            'O campo invoiceAuthProtocol, segundo integração com MS, deve ser enviado em formato numérico, sendo sua estrutura representada conforme abaixo:
            '- Sequencial de Terminal em Número de 3 Caracteres.
            'Número de Autorização de 9 Caracteres .Data e Hora do Envio ao Servidor estruturados em formato AAAAMMDDHHMMSS.

            'FONTE .DOC
            '   invoiceAuthProtocol: correlator recebidos como retorno do uso da função Sales.transaction;
            GetProtocolo = strPar.sCodTerminal.PadLeft(3, "0"c) & strPar.sNroAutorizacao & strPar.strDadosPadrao.sData.Replace("/", "").Replace(":", "").Replace(" ", "").Trim()
            GetProtocolo = ""
        End Function

    End Class
End Namespace
