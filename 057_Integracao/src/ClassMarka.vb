' Builds SOAP request bodies as plain strings for the AtualizaCadastro, BuscaConsumidor,
' OfertaProduto, InsereVenda, EstornaVenda and EstornaVendaParcial operations. Each request
' builder takes a Login and one input structure. Most of them first turn Nothing strings into
' empty ones, then write the fields in a fixed element order. All of them append the dadoslogin
' block from MontaLogin before closing the operation, body and envelope tags. Text passes through
' XmlTexto for escaping, whole numbers are concatenated as digits, and decimals go through
' objAUX.FormatDec with iCasasQtd or iCasasVlr. The builders read no instance state, so calls can
' come in any order.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Public Class ClassMarka
    Private _oComando As New Conexao.GenericCommand
    Private _oAdo As New Conexao.ADOSeven.GenericSql


#Region "Montar Xml"

    ''' <summary>
    ''' Returns String.Empty for Nothing; otherwise it returns the value with the XML-special
    ''' characters replaced by entities, so "A&amp;B &lt;x&gt;" becomes "A&amp;amp;B
    ''' &amp;lt;x&amp;gt;". Every string value placed inside an element goes through here, while
    ''' Integer, Long and formatted decimal values are concatenated directly.
    ''' </summary>
    Private Function XmlTexto(valor As String) As String
        If valor Is Nothing Then
            Return String.Empty
        End If
        Return System.Security.SecurityElement.Escape(valor)
    End Function

    ''' <summary>
    ''' Writes one cliente element and then the login block, inside an AtualizaCadastro operation.
    ''' Cliente is a structure passed by value, so the Nothing-to-empty assignments below change
    ''' only this method's copy; the caller's variable keeps its Nothing fields.
    ''' </summary>
    Private Function MontaAtualizaCadastro(strLogin As Login, strCliente As Cliente) As String
        Dim StringXML As String

        ' Each check turns an unset string into "", so an unset field ends up as an empty element
        ' such as <bairro></bairro> rather than being left out.
        If strCliente.sAdesao Is Nothing Then
            strCliente.sAdesao = String.Empty
        End If

        If strCliente.sBairro Is Nothing Then
            strCliente.sBairro = String.Empty
        End If

        If strCliente.sBloqueado Is Nothing Then
            strCliente.sBloqueado = String.Empty
        End If

        If strCliente.sCanal Is Nothing Then
            strCliente.sCanal = String.Empty
        End If

        If strCliente.sCartao Is Nothing Then
            strCliente.sCartao = String.Empty
        End If

        If strCliente.sCartaoTitular Is Nothing Then
            strCliente.sCartaoTitular = String.Empty
        End If

        If strCliente.sCep Is Nothing Then
            strCliente.sCep = String.Empty
        End If

        If strCliente.sCidade Is Nothing Then
            strCliente.sCidade = String.Empty
        End If

        If strCliente.sClienteDesde Is Nothing Then
            strCliente.sClienteDesde = String.Empty
        End If

        If strCliente.sCodAtendente Is Nothing Then
            strCliente.sCodAtendente = String.Empty
        End If

        If strCliente.sCodIndicador Is Nothing Then
            strCliente.sCodIndicador = String.Empty
        End If

        If strCliente.sComplemento Is Nothing Then
            strCliente.sComplemento = String.Empty
        End If

        If strCliente.sDataAlteracao Is Nothing Then
            strCliente.sDataAlteracao = String.Empty
        End If

        If strCliente.sDataNascimento Is Nothing Then
            strCliente.sDataNascimento = String.Empty
        End If

        If strCliente.sEmail Is Nothing Then
            strCliente.sEmail = String.Empty
        End If

        If strCliente.sEndereco Is Nothing Then
            strCliente.sEndereco = String.Empty
        End If

        If strCliente.sEstado Is Nothing Then
            strCliente.sEstado = String.Empty
        End If

        If strCliente.sEstadoCivil Is Nothing Then
            strCliente.sEstadoCivil = String.Empty
        End If

        If strCliente.sFase Is Nothing Then
            strCliente.sFase = String.Empty
        End If

        If strCliente.sFonteDados Is Nothing Then
            strCliente.sFonteDados = String.Empty
        End If

        If strCliente.sGrupo Is Nothing Then
            strCliente.sGrupo = String.Empty
        End If

        If strCliente.sMotivo Is Nothing Then
            strCliente.sMotivo = String.Empty
        End If

        If strCliente.sNome Is Nothing Then
            strCliente.sNome = String.Empty
        End If

        If strCliente.sNomePortado Is Nothing Then
            strCliente.sNomePortado = String.Empty
        End If

        If strCliente.sNumero Is Nothing Then
            strCliente.sNumero = String.Empty
        End If

        If strCliente.sRG Is Nothing Then
            strCliente.sRG = String.Empty
        End If

        If strCliente.sSenha Is Nothing Then
            strCliente.sSenha = String.Empty
        End If

        If strCliente.sSexo Is Nothing Then
            strCliente.sSexo = String.Empty
        End If

        If strCliente.sTelCelular Is Nothing Then
            strCliente.sTelCelular = String.Empty
        End If

        If strCliente.sTelComercial Is Nothing Then
            strCliente.sTelComercial = String.Empty
        End If

        If strCliente.sTelResidencial Is Nothing Then
            strCliente.sTelResidencial = String.Empty
        End If

        If strCliente.sTipoCliente Is Nothing Then
            strCliente.sTipoCliente = String.Empty
        End If

        If strCliente.sTokenCadastro Is Nothing Then
            strCliente.sTokenCadastro = String.Empty
        End If

        ' The envelope declares the fid namespace, but AtualizaCadastro and its children carry no
        ' prefix. iCPF, iCNPJ and iProfissao are numbers joined with &, so an unset one prints as
        ' 0, and a Long drops leading zeros: 01234567890 is stored as 1234567890 and written as
        ' <cpf>1234567890</cpf>. The estadocivil element takes the string sEstadoCivil, not
        ' iEstadoCivil.
        StringXML = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:fid=""fidelidade"">   " & vbCrLf &
"<soapenv:Header/>" & vbCrLf &
"<soapenv:Body>" & vbCrLf &
"<AtualizaCadastro>" & vbCrLf &
"<fase>" & XmlTexto(strCliente.sFase) & "</fase>" & vbCrLf &
"<cliente>" & vbCrLf &
"<nome>" & XmlTexto(strCliente.sNome) & "</nome>   " & vbCrLf &
"<cartao>" & XmlTexto(strCliente.sCartao) & "</cartao>" & vbCrLf &
"<cpf>" & strCliente.iCPF & "</cpf>" & vbCrLf &
"<sexo>" & XmlTexto(strCliente.sSexo) & "</sexo>" & vbCrLf &
"<rg>" & XmlTexto(strCliente.sRG) & "</rg>" & vbCrLf &
"<cnpj>" & strCliente.iCNPJ & "</cnpj>" & vbCrLf &
"<nomeportador>" & XmlTexto(strCliente.sNomePortado) & "</nomeportador>" & vbCrLf &
"<grupo>" & XmlTexto(strCliente.sGrupo) & "</grupo> " & vbCrLf &
"<datanascimento>" & XmlTexto(strCliente.sDataNascimento) & "</datanascimento>" & vbCrLf &
"<estadocivil>" & XmlTexto(strCliente.sEstadoCivil) & "</estadocivil>" & vbCrLf &
"<telresidencial>" & XmlTexto(strCliente.sTelResidencial) & "</telresidencial>" & vbCrLf &
"<telcomercial>" & XmlTexto(strCliente.sTelComercial) & "</telcomercial>" & vbCrLf &
"<telcelular>" & XmlTexto(strCliente.sTelCelular) & "</telcelular>" & vbCrLf &
"<email>" & XmlTexto(strCliente.sEmail) & "</email>" & vbCrLf &
"<profissao>" & strCliente.iProfissao & "</profissao>" & vbCrLf &
"<clientedesde>" & XmlTexto(strCliente.sClienteDesde) & "</clientedesde>" & vbCrLf &
"<tipocliente>" & XmlTexto(strCliente.sTipoCliente) & "</tipocliente>" & vbCrLf &
"<endereco>" & XmlTexto(strCliente.sEndereco) & "</endereco>" & vbCrLf &
"<numero>" & XmlTexto(strCliente.sNumero) & "</numero>" & vbCrLf &
"<bairro>" & XmlTexto(strCliente.sBairro) & "</bairro>" & vbCrLf &
"<complemento>" & XmlTexto(strCliente.sComplemento) & "</complemento>" & vbCrLf &
"<cidade>" & XmlTexto(strCliente.sCidade) & "</cidade>" & vbCrLf &
"<estado>" & XmlTexto(strCliente.sEstado) & "</estado>" & vbCrLf &
"<cep>" & XmlTexto(strCliente.sCep) & "</cep>" & vbCrLf &
"<cartaotitular>" & XmlTexto(strCliente.sCartaoTitular) & "</cartaotitular>" & vbCrLf &
"<bloqueado>" & XmlTexto(strCliente.sBloqueado) & "</bloqueado>" & vbCrLf &
"<motivo>" & XmlTexto(strCliente.sMotivo) & "</motivo>" & vbCrLf &
"<dataalteracao>" & XmlTexto(strCliente.sDataAlteracao) & "</dataalteracao>" & vbCrLf &
"<adesao>" & XmlTexto(strCliente.sAdesao) & "</adesao>" & vbCrLf &
"<codatendente>" & XmlTexto(strCliente.sCodAtendente) & "</codatendente>" & vbCrLf &
"<tokencadastro>" & XmlTexto(strCliente.sTokenCadastro) & "</tokencadastro>" & vbCrLf &
"<senha>" & XmlTexto(strCliente.sSenha) & "</senha>" & vbCrLf &
"<fontedados>" & XmlTexto(strCliente.sFonteDados) & "</fontedados>" & vbCrLf &
"<canal>" & XmlTexto(strCliente.sCanal) & "</canal>" & vbCrLf &
"</cliente>" & vbCrLf

        ' dadoslogin sits after the closing cliente tag and before the closing operation tag;
        ' every builder in this class puts it in that position.
        StringXML = StringXML & MontaLogin(strLogin)

        ' These closing tags mirror the opening ones in reverse order, so adding or renaming a
        ' wrapper element means changing both sides or the XML stops being well formed.
        StringXML = StringXML &
"</AtualizaCadastro>" & vbCrLf &
"</soapenv:Body>" & vbCrLf &
"</soapenv:Envelope>" & vbCrLf

        Return StringXML
    End Function

    ''' <summary>
    ''' Unlike the fidelidade builders, this one starts with an XML declaration and uses the soap
    ''' prefix. It places BuscaConsumidor in the default namespace Linker20, which its children and
    ''' the appended dadoslogin inherit.
    ''' </summary>
    Private Function MontaBuscaConsumidor(strLogin As Login, strBusca As BUSCACONSUMIDOR) As String
        Dim StringXml As String

        If strBusca.sEmail Is Nothing Then
            strBusca.sEmail = String.Empty
        End If

        If strBusca.sFase Is Nothing Then
            strBusca.sFase = String.Empty
        End If

        If strBusca.sGenericoBuscaConsumidor Is Nothing Then
            strBusca.sGenericoBuscaConsumidor = String.Empty
        End If

        If strBusca.sLoginFaceBook Is Nothing Then
            strBusca.sLoginFaceBook = String.Empty
        End If

        If strBusca.sLoginGoogle Is Nothing Then
            strBusca.sLoginGoogle = String.Empty
        End If

        If strBusca.sSenha Is Nothing Then
            strBusca.sSenha = String.Empty
        End If

        If strBusca.sTelefone Is Nothing Then
            strBusca.sTelefone = String.Empty
        End If

        ' Every search value follows a space inside its element, so CPF 123 appears as <CPF>
        ' 123</CPF>. Numeric options left at their default go out as 0 rather than being omitted,
        ' so the receiver sees all of the options on each call.
        StringXml = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
"<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" & vbCrLf &
"<soap:Body>" & vbCrLf &
"<BuscaConsumidor xmlns=""Linker20"">" & vbCrLf &
"<fase>" & XmlTexto(strBusca.sFase) & "</fase>" & vbCrLf &
"<opcoesbuscaconsumidor>" & vbCrLf &
"<CPF> " & strBusca.iCPF & "</CPF>" & vbCrLf &
"<CNPJ> " & strBusca.iCNPJ & "</CNPJ>" & vbCrLf &
"<cartao> " & strBusca.iCartao & "</cartao>" & vbCrLf &
"<email> " & XmlTexto(strBusca.sEmail) & "</email>" & vbCrLf &
"<telefone> " & XmlTexto(strBusca.sTelefone) & "</telefone>" & vbCrLf &
"<codcliente> " & strBusca.iCodCliente & "</codcliente>" & vbCrLf &
"<genericobuscaconsumidor> " & XmlTexto(strBusca.sGenericoBuscaConsumidor) & "</genericobuscaconsumidor>" & vbCrLf &
"<loginfacebook> " & XmlTexto(strBusca.sLoginFaceBook) & "</loginfacebook>" & vbCrLf &
"<logingoogle> " & XmlTexto(strBusca.sLoginGoogle) & "</logingoogle>" & vbCrLf &
"</opcoesbuscaconsumidor>" & vbCrLf

        StringXml = StringXml & MontaLogin(strLogin)

        StringXml = StringXml &
"</BuscaConsumidor>" & vbCrLf &
"</soap:Body>" & vbCrLf &
"</soap:Envelope>" & vbCrLf

        Return StringXml
    End Function

    ''' <summary>
    ''' Builds an EstornaVenda request from sFase and sIdVenda only; the Venda's item list is not
    ''' read here, so it may be Nothing for this call.
    ''' </summary>
    Private Function MontaExtornoVenda(strlogin As Login, strVenda As Venda) As String
        Dim StringXML As String

        ' Any exception raised while building is replaced by a new one whose message is a prefix
        ' plus the original message; the original exception object and its stack trace are not
        ' attached.
        Try

            If strVenda.sFase Is Nothing Then
                strVenda.sFase = String.Empty
            End If

            If strVenda.sIdVenda Is Nothing Then
                strVenda.sIdVenda = String.Empty
            End If

            StringXML = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
"<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" & vbCrLf &
"  <soap:Body>" & vbCrLf &
"    <EstornaVenda xmlns=""Linker20"">" & vbCrLf &
"    <fase>" & XmlTexto(strVenda.sFase) & "</fase>" & vbCrLf &
"      <id_vendapdv>" & XmlTexto(strVenda.sIdVenda) & "</id_vendapdv>" & vbCrLf
            StringXML = StringXML & MontaLogin(strlogin)
            StringXML = StringXML & "    </EstornaVenda>" & vbCrLf &
"  </soap:Body>" & vbCrLf &
"</soap:Envelope>" & vbCrLf

        Catch ex As Exception
            Throw New Exception("Erro MontaExtronoVenda" & vbCrLf & ex.Message)
        End Try

        ' This is reached only when the Try block completed, because the Catch always throws, so
        ' StringXML has been assigned by this point.
        Return StringXML

    End Function

    ''' <summary>
    ''' Builds an EstornaVendaParcial request with the sale id, the card and, for each item, its id,
    ''' product code and quantity. strVenda.strItem must be a created list; if it is Nothing,
    ''' reading Count throws and the Catch rethrows with this method's prefix.
    ''' </summary>
    Private Function MontaExtornoVendaParcial(strlogin As Login, strVenda As Venda) As String
        Dim StringXML As String
        Dim StrItem As New Item
        Dim intL As Integer

        Try

            If strVenda.sCartao Is Nothing Then
                strVenda.sCartao = String.Empty
            End If

            If strVenda.sFase Is Nothing Then
                strVenda.sFase = String.Empty
            End If

            If strVenda.sIdVenda Is Nothing Then
                strVenda.sIdVenda = String.Empty
            End If

            StringXML = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
"<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" & vbCrLf &
"  <soap:Body>" & vbCrLf &
"    <EstornaVendaParcial xmlns=""Linker20"">" & vbCrLf &
"    <fase>" & XmlTexto(strVenda.sFase) & "</fase>" & vbCrLf &
"      <estorno>" & vbCrLf &
"        <id_vendapdv>" & XmlTexto(strVenda.sIdVenda) & "</id_vendapdv>" & vbCrLf &
"        <cartao>" & XmlTexto(strVenda.sCartao) & "</cartao>" & vbCrLf &
"        <items>" & vbCrLf

            ' An empty list makes the loop run zero times, which leaves an empty items element.
            ' With three items, indices 0, 1 and 2 are read in list order.
            For intL = 0 To strVenda.strItem.Count - 1

                StrItem = New Item
                ' The indexer returns a copy of the Item structure, so the defaults set on StrItem
                ' below never reach the list held by strVenda.
                StrItem = strVenda.strItem.Item(intL)

                If StrItem.sAtributo1 Is Nothing Then
                    StrItem.sAtributo1 = String.Empty
                End If

                If StrItem.sAtributo2 Is Nothing Then
                    StrItem.sAtributo2 = String.Empty
                End If

                If StrItem.sEnvioGenerico Is Nothing Then
                    StrItem.sEnvioGenerico = String.Empty
                End If

                If StrItem.sPontuar Is Nothing Then
                    StrItem.sPontuar = String.Empty
                End If

                If StrItem.sProduto Is Nothing Then
                    StrItem.sProduto = String.Empty
                End If

                If StrItem.sCodigoProduto Is Nothing Then
                    StrItem.sCodigoProduto = String.Empty
                End If

                If StrItem.sCodAtendente Is Nothing Then
                    StrItem.sCodAtendente = String.Empty
                End If

                ' CStr turns the Decimal into text using the current culture before FormatDec sees
                ' it. For example, 1.5 becomes "1,5" under a comma-decimal culture and is then
                ' passed with iCasasQtd and True.
                StringXML = StringXML & "          <EstornoItem>" & vbCrLf &
"            <id_item>" & StrItem.iIdItem & "</id_item>" & vbCrLf &
"            <codigoproduto>" & XmlTexto(StrItem.sCodigoProduto) & "</codigoproduto>" & vbCrLf &
"            <quantidade>" & objAUX.FormatDec(CStr(StrItem.dQuantidade), iCasasQtd, True) & "</quantidade>" & vbCrLf &
"         </EstornoItem>" & vbCrLf

            Next

            ' items and estorno are closed before the login is appended, so dadoslogin becomes a
            ' sibling of estorno inside EstornaVendaParcial.
            StringXML = StringXML & "        </items>" & vbCrLf &
"      </estorno>" & vbCrLf
            StringXML = StringXML & MontaLogin(strlogin)

            StringXML = StringXML & "    </EstornaVendaParcial>" & vbCrLf &
"  </soap:Body>" & vbCrLf &
"</soap:Envelope>" & vbCrLf

        Catch ex As Exception
            Throw New Exception("Erro MOntaExtronoVendaParcial" & vbCrLf & ex.Message)
        End Try

        Return StringXML

    End Function

    ''' <summary>
    ''' Returns only the dadoslogin fragment, with no envelope, for the other builders to insert
    ''' before their closing operation tag. Numeric ids print as digits and default to 0, and each
    ''' value follows a space inside its element.
    ''' </summary>
    Private Function MontaLogin(strLogin As Login) As String
        Dim StringXML As String
        Try

            StringXML = "<dadoslogin>" & vbCrLf &
"<login> " & XmlTexto(strLogin.sLogin) & "</login>" & vbCrLf &
"<senha> " & XmlTexto(strLogin.sSenha) & "</senha>" & vbCrLf &
"<idloja> " & strLogin.iIdLoja & "</idloja>" & vbCrLf &
"<idcliente> " & strLogin.iIdCliente & "</idcliente>" & vbCrLf &
"<codvendedor> " & strLogin.iCodVendedor & "</codvendedor>" & vbCrLf &
"<nomevendedor> " & XmlTexto(strLogin.sNomeVendedor) & "</nomevendedor>" & vbCrLf &
"<idmaquina> " & strLogin.iIdMaquina & "</idmaquina>" & vbCrLf &
"</dadoslogin>" & vbCrLf

            Return StringXML
        Catch ex As Exception
            Throw New Exception("MontaLogin")

        End Try
    End Function

    ''' <summary>
    ''' Builds an fid:OfertaProduto request for a single product line. The function and StringXML
    ''' have no declared type, so they are Object, and callers receive the string as Object. Strings
    ''' are not pre-filled here; XmlTexto alone turns Nothing into empty text.
    ''' </summary>
    Private Function MontaOferta(strlogin As Login, strProd As OfertaProduto)
        Dim StringXML
        Try

            ' The XML comment line is part of the payload and goes to the service with the rest.
            ' quantidade uses iCasasQtd and valor uses iCasasVlr, each passed to FormatDec after a
            ' culture-dependent CStr.
            StringXML = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:fid=""fidelidade"">" & vbCrLf &
"<soapenv:Header/>" & vbCrLf &
"<soapenv:Body>" & vbCrLf &
"<fid:OfertaProduto>" & vbCrLf &
"<!--You may enter the following 5 items in any order-->" & vbCrLf &
"<fase>" & XmlTexto(strProd.sFase) & "</fase>" & vbCrLf &
"<cpf>" & strProd.iCPF & "</cpf>" & vbCrLf &
"<cartao>" & XmlTexto(strProd.sCartao) & "</cartao>" & vbCrLf &
"<itensoferta>" & vbCrLf &
"<vendaitemoferta>" & vbCrLf &
"<codigoproduto>" & XmlTexto(strProd.sCodigoProduto) & "</codigoproduto>" & vbCrLf &
"<quantidade>" & objAUX.FormatDec(CStr(strProd.dQuantidade), iCasasQtd, True) & "</quantidade>" & vbCrLf &
"<valor>" & objAUX.FormatDec(CStr(strProd.dValor), iCasasVlr, True) & "</valor>" & vbCrLf &
"</vendaitemoferta>" & vbCrLf &
"</itensoferta>" & vbCrLf
            StringXML = StringXML & MontaLogin(strlogin)
            StringXML = StringXML & "</fid:OfertaProduto>" & vbCrLf &
"</soapenv:Body>" & vbCrLf &
"</soapenv:Envelope>" & vbCrLf

        Catch ex As Exception
            Throw New Exception("Erro MontaOferta")
        End Try

        Return StringXML

    End Function

    ''' <summary>
    ''' Builds an fid:InsereVenda request with the sale header, then one vendaitem per element of
    ''' strVda.strItem in list order, then the login block. strVda.strItem must not be Nothing;
    ''' otherwise reading Count throws and the Catch replaces the error with a fixed message.
    ''' </summary>
    Private Function MontaInserePreVenda(strlogin As Login, strVda As Venda) As String
        Dim StringXML As String
        Dim strItem As New Item
        Dim intL As Integer

        Try

            If strVda.sCartao Is Nothing Then
                strVda.sCartao = String.Empty
            End If

            If strVda.sCodAtendente Is Nothing Then
                strVda.sCodAtendente = String.Empty
            End If

            If strVda.sCodVendedor Is Nothing Then
                strVda.sCumpoFiscal = String.Empty
            End If

            If strVda.sCupomDesconto Is Nothing Then
                strVda.sCupomDesconto = String.Empty
            End If

            If strVda.sDatahora Is Nothing Then
                strVda.sDatahora = String.Empty
            End If

            If strVda.sFase Is Nothing Then
                strVda.sFase = String.Empty
            End If

            If strVda.sFormaPagamento Is Nothing Then
                strVda.sFormaPagamento = String.Empty
            End If

            If strVda.sIdCliente Is Nothing Then
                strVda.sIdCliente = String.Empty
            End If

            If strVda.sIdVenda Is Nothing Then
                strVda.sIdVenda = String.Empty
            End If

            If strVda.sIndicador Is Nothing Then
                strVda.sIndicador = String.Empty
            End If

            If strVda.sPontosTotal Is Nothing Then
                strVda.sPontosTotal = String.Empty
            End If

            If strVda.sPontuar Is Nothing Then
                strVda.sPontuar = String.Empty
            End If

            If strVda.sTokenResgate Is Nothing Then
                strVda.sTokenResgate = String.Empty
            End If


            ' The totals use iCasasVlr, except descontototalvalor, which always passes 2 to
            ' FormatDec; the item-level discount below follows the same split.
            StringXML = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:fid=""fidelidade"">" & vbCrLf &
"   <soapenv:Header/>" & vbCrLf &
"   <soapenv:Body>" & vbCrLf &
"      <fid:InsereVenda>" & vbCrLf &
"         <fase>" & XmlTexto(strVda.sFase) & "</fase>" & vbCrLf &
"         <venda>" & vbCrLf &
"            <id_vendapdv>" & XmlTexto(strVda.sIdVenda) & "</id_vendapdv>" & vbCrLf &
"            <datahora>" & XmlTexto(strVda.sDatahora) & "</datahora>" & vbCrLf &
"            <cartao>" & XmlTexto(strVda.sCartao) & "</cartao>" & vbCrLf &
"            <valortotalbruto>" & objAUX.FormatDec(CStr(strVda.dValorTotalBruto), iCasasVlr, True) & "</valortotalbruto>" & vbCrLf &
"            <descontototalvalor>" & objAUX.FormatDec(CStr(strVda.dDescontoTotalValor), 2, True) & "</descontototalvalor>" & vbCrLf &
"            <valortotalliquido>" & objAUX.FormatDec(CStr(strVda.dValorTotalLiquido), iCasasVlr, True) & "</valortotalliquido>" & vbCrLf &
"            <valor_resgate>" & objAUX.FormatDec(CStr(strVda.dValorResgate), iCasasVlr, True) & "</valor_resgate>" & vbCrLf &
"            <cupomfiscal>" & XmlTexto(strVda.sCumpoFiscal) & "</cupomfiscal>" & vbCrLf &
"            <cupomdesconto>" & XmlTexto(strVda.sCupomDesconto) & "</cupomdesconto>" & vbCrLf &
"            <formapagamento>" & XmlTexto(strVda.sFormaPagamento) & "</formapagamento>" & vbCrLf &
"            <indicador>" & XmlTexto(strVda.sIndicador) & "</indicador>" & vbCrLf &
"            <codatendente>" & XmlTexto(strVda.sCodAtendente) & "</codatendente>" & vbCrLf &
"            <codvendedor>" & XmlTexto(strVda.sCodVendedor) & "</codvendedor>" & vbCrLf &
"            <idcliente>" & XmlTexto(strVda.sIdCliente) & "</idcliente>" & vbCrLf &
"            <pontostotal>" & XmlTexto(strVda.sPontosTotal) & "</pontostotal>" & vbCrLf &
"            <token_resgate>" & XmlTexto(strVda.sTokenResgate) & "</token_resgate>" & vbCrLf &
"            <itens>" & vbCrLf

            ' Each item is identified by its own iIdItem, not by the loop index, so ids come out
            ' exactly as the caller set them, duplicates included.
            For intL = 0 To strVda.strItem.Count - 1

                strItem = New Item
                ' The list element is copied into strItem, so the defaults assigned below affect
                ' only the XML, not the caller's list.
                strItem = strVda.strItem.Item(intL)

                If strItem.sAtributo1 Is Nothing Then
                    strItem.sAtributo1 = String.Empty
                End If

                If strItem.sAtributo2 Is Nothing Then
                    strItem.sAtributo2 = String.Empty
                End If

                If strItem.sEnvioGenerico Is Nothing Then
                    strItem.sEnvioGenerico = String.Empty
                End If

                If strItem.sPontuar Is Nothing Then
                    strItem.sPontuar = String.Empty
                End If

                If strItem.sProduto Is Nothing Then
                    strItem.sProduto = String.Empty
                End If

                If strItem.sCodigoProduto Is Nothing Then
                    strItem.sCodigoProduto = String.Empty
                End If

                If strItem.sCodAtendente Is Nothing Then
                    strItem.sCodAtendente = String.Empty
                End If

                ' Only atributo1 and atributo2 carry data; atributo3 to atributo13 and param1 to
                ' param5 are written empty on every item. sCanalVenda is not pre-filled, but
                ' XmlTexto turns Nothing into "". ean is a Long written as digits, so an unset one
                ' prints as 0.
                StringXML = StringXML & " <vendaitem>" & vbCrLf &
" <id_item>" & strItem.iIdItem & "</id_item>" & vbCrLf &
" <produto>" & XmlTexto(strItem.sProduto) & "</produto>" & vbCrLf &
" <codigoproduto>" & XmlTexto(strItem.sCodigoProduto) & "</codigoproduto>" & vbCrLf &
" <quantidade>" & objAUX.FormatDec(CStr(strItem.dQuantidade), iCasasQtd, True) & "</quantidade>" & vbCrLf &
" <valorbruto>" & objAUX.FormatDec(CStr(strItem.dValorBruto), iCasasVlr, True) & "</valorbruto>" & vbCrLf &
" <descontovalor>" & objAUX.FormatDec(CStr(strItem.dDescontoValor), 2, True) & "</descontovalor>" & vbCrLf &
" <valorliquido>" & objAUX.FormatDec(CStr(strItem.dValorLiquido), iCasasVlr, True) & "</valorliquido>" & vbCrLf &
" <ean>" & strItem.iEan & "</ean>" & vbCrLf &
" <estoque>" & objAUX.FormatDec(CStr(strItem.dEstoque), iCasasQtd, True) & "</estoque>" & vbCrLf &
" <pontuar>" & XmlTexto(strItem.sPontuar) & "</pontuar> " & vbCrLf &
" <canalvendas>" & XmlTexto(strItem.sCanalVenda) & "</canalvendas> " & vbCrLf &
" <atributo1>" & XmlTexto(strItem.sAtributo1) & "</atributo1>" & vbCrLf &
" <atributo2>" & XmlTexto(strItem.sAtributo2) & "</atributo2>" & vbCrLf &
" <atributo3></atributo3>" & vbCrLf &
" <atributo4></atributo4>" & vbCrLf &
" <atributo5></atributo5>" & vbCrLf &
" <atributo6></atributo6>" & vbCrLf &
" <atributo7></atributo7>" & vbCrLf &
" <atributo8></atributo8>" & vbCrLf &
" <atributo9></atributo9>" & vbCrLf &
" <atributo10></atributo10>" & vbCrLf &
" <atributo11></atributo11>" & vbCrLf &
" <atributo12></atributo12>" & vbCrLf &
" <atributo13></atributo13>" & vbCrLf &
" <codatendente>" & XmlTexto(strItem.sCodAtendente) & "</codatendente>" & vbCrLf &
" <envioGenerico>" & vbCrLf &
"       <param1></param1>" & vbCrLf &
"       <param2></param2>" & vbCrLf &
"       <param3></param3>" & vbCrLf &
"       <param4></param4>" & vbCrLf &
"       <param5></param5>" & vbCrLf &
"                  </envioGenerico>" & vbCrLf &
" </vendaitem>" & vbCrLf

            Next

            ' items and venda are closed before the login is appended, so dadoslogin is a sibling
            ' of venda inside fid:InsereVenda.
            StringXML = StringXML & " </itens>" & vbCrLf &
" </venda>" & vbCrLf
            StringXML = StringXML & MontaLogin(strlogin)

            ' A tab follows the closing envelope tag; whitespace after the root element is allowed
            ' in XML and does not change the document.
            StringXML = StringXML &
" </fid:InsereVenda>" & vbCrLf &
" </soapenv:Body>" & vbCrLf &
"</soapenv:Envelope>" & vbTab & vbCrLf


        Catch ex As Exception
            Throw New Exception("Erro MontaINseriVenda")

        End Try
        Return StringXML
    End Function

    ''' <summary>
    ''' Produces the same InsereVenda envelope as MontaInserePreVenda for the same Login and Venda,
    ''' field for field. It has no declared return type, so the string comes back as Object.
    ''' </summary>
    Private Function MontaInserirVenda(strlogin As Login, strVda As Venda)
        Dim StringXML
        Dim strItem As New Item
        Dim intL As Integer

        Try

            If strVda.sCartao Is Nothing Then
                strVda.sCartao = String.Empty
            End If

            If strVda.sCodAtendente Is Nothing Then
                strVda.sCodAtendente = String.Empty
            End If

            If strVda.sCodVendedor Is Nothing Then
                strVda.sCumpoFiscal = String.Empty
            End If

            If strVda.sCupomDesconto Is Nothing Then
                strVda.sCupomDesconto = String.Empty
            End If

            If strVda.sDatahora Is Nothing Then
                strVda.sDatahora = String.Empty
            End If

            If strVda.sFase Is Nothing Then
                strVda.sFase = String.Empty
            End If

            If strVda.sFormaPagamento Is Nothing Then
                strVda.sFormaPagamento = String.Empty
            End If

            If strVda.sIdCliente Is Nothing Then
                strVda.sIdCliente = String.Empty
            End If

            If strVda.sIdVenda Is Nothing Then
                strVda.sIdVenda = String.Empty
            End If

            If strVda.sIndicador Is Nothing Then
                strVda.sIndicador = String.Empty
            End If

            If strVda.sPontosTotal Is Nothing Then
                strVda.sPontosTotal = String.Empty
            End If

            If strVda.sPontuar Is Nothing Then
                strVda.sPontuar = String.Empty
            End If

            If strVda.sTokenResgate Is Nothing Then
                strVda.sTokenResgate = String.Empty
            End If


            StringXML = "<soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:fid=""fidelidade"">" & vbCrLf &
"   <soapenv:Header/>" & vbCrLf &
"   <soapenv:Body>" & vbCrLf &
"      <fid:InsereVenda>" & vbCrLf &
"         <fase>" & XmlTexto(strVda.sFase) & "</fase>" & vbCrLf &
"         <venda>" & vbCrLf &
"            <id_vendapdv>" & XmlTexto(strVda.sIdVenda) & "</id_vendapdv>" & vbCrLf &
"            <datahora>" & XmlTexto(strVda.sDatahora) & "</datahora>" & vbCrLf &
"            <cartao>" & XmlTexto(strVda.sCartao) & "</cartao>" & vbCrLf &
"            <valortotalbruto>" & objAUX.FormatDec(CStr(strVda.dValorTotalBruto), iCasasVlr, True) & "</valortotalbruto>" & vbCrLf &
"            <descontototalvalor>" & objAUX.FormatDec(CStr(strVda.dDescontoTotalValor), 2, True) & "</descontototalvalor>" & vbCrLf &
"            <valortotalliquido>" & objAUX.FormatDec(CStr(strVda.dValorTotalLiquido), iCasasVlr, True) & "</valortotalliquido>" & vbCrLf &
"            <valor_resgate>" & objAUX.FormatDec(CStr(strVda.dValorResgate), iCasasVlr, True) & "</valor_resgate>" & vbCrLf &
"            <cupomfiscal>" & XmlTexto(strVda.sCumpoFiscal) & "</cupomfiscal>" & vbCrLf &
"            <cupomdesconto>" & XmlTexto(strVda.sCupomDesconto) & "</cupomdesconto>" & vbCrLf &
"            <formapagamento>" & XmlTexto(strVda.sFormaPagamento) & "</formapagamento>" & vbCrLf &
"            <indicador>" & XmlTexto(strVda.sIndicador) & "</indicador>" & vbCrLf &
"            <codatendente>" & XmlTexto(strVda.sCodAtendente) & "</codatendente>" & vbCrLf &
"            <codvendedor>" & XmlTexto(strVda.sCodVendedor) & "</codvendedor>" & vbCrLf &
"            <idcliente>" & XmlTexto(strVda.sIdCliente) & "</idcliente>" & vbCrLf &
"            <pontostotal>" & XmlTexto(strVda.sPontosTotal) & "</pontostotal>" & vbCrLf &
"            <token_resgate>" & XmlTexto(strVda.sTokenResgate) & "</token_resgate>" & vbCrLf &
"            <itens>" & vbCrLf

            ' Same iteration as in MontaInserePreVenda: zero items give an empty itens element,
            ' and each element is copied out of the list before its strings are filled.
            For intL = 0 To strVda.strItem.Count - 1

                strItem = New Item
                strItem = strVda.strItem.Item(intL)

                If strItem.sAtributo1 Is Nothing Then
                    strItem.sAtributo1 = String.Empty
                End If

                If strItem.sAtributo2 Is Nothing Then
                    strItem.sAtributo2 = String.Empty
                End If

                If strItem.sEnvioGenerico Is Nothing Then
                    strItem.sEnvioGenerico = String.Empty
                End If

                If strItem.sPontuar Is Nothing Then
                    strItem.sPontuar = String.Empty
                End If

                If strItem.sProduto Is Nothing Then
                    strItem.sProduto = String.Empty
                End If

                If strItem.sCodigoProduto Is Nothing Then
                    strItem.sCodigoProduto = String.Empty
                End If

                If strItem.sCodAtendente Is Nothing Then
                    strItem.sCodAtendente = String.Empty
                End If

                ' The outer parentheses only group the concatenation, so each item block is the
                ' same text the other sales builder writes.
                StringXML = StringXML & (" <vendaitem>" & vbCrLf &
" <id_item>" & strItem.iIdItem & "</id_item>" & vbCrLf &
" <produto>" & XmlTexto(strItem.sProduto) & "</produto>" & vbCrLf &
" <codigoproduto>" & XmlTexto(strItem.sCodigoProduto) & "</codigoproduto>" & vbCrLf &
" <quantidade>" & objAUX.FormatDec(CStr(strItem.dQuantidade), iCasasQtd, True) & "</quantidade>" & vbCrLf &
" <valorbruto>" & objAUX.FormatDec(CStr(strItem.dValorBruto), iCasasVlr, True) & "</valorbruto>" & vbCrLf &
" <descontovalor>" & objAUX.FormatDec(CStr(strItem.dDescontoValor), 2, True) & "</descontovalor>" & vbCrLf &
" <valorliquido>" & objAUX.FormatDec(CStr(strItem.dValorLiquido), iCasasVlr, True) & "</valorliquido>" & vbCrLf &
" <ean>" & strItem.iEan & "</ean>" & vbCrLf &
" <estoque>" & objAUX.FormatDec(CStr(strItem.dEstoque), iCasasQtd, True) & "</estoque>" & vbCrLf &
" <pontuar>" & XmlTexto(strItem.sPontuar) & "</pontuar> " & vbCrLf &
" <canalvendas>" & XmlTexto(strItem.sCanalVenda) & "</canalvendas> " & vbCrLf &
" <atributo1>" & XmlTexto(strItem.sAtributo1) & "</atributo1>" & vbCrLf &
" <atributo2>" & XmlTexto(strItem.sAtributo2) & "</atributo2>" & vbCrLf &
" <atributo3></atributo3>" & vbCrLf &
" <atributo4></atributo4>" & vbCrLf &
" <atributo5></atributo5>" & vbCrLf &
" <atributo6></atributo6>" & vbCrLf &
" <atributo7></atributo7>" & vbCrLf &
" <atributo8></atributo8>" & vbCrLf &
" <atributo9></atributo9>" & vbCrLf &
" <atributo10></atributo10>" & vbCrLf &
" <atributo11></atributo11>" & vbCrLf &
" <atributo12></atributo12>" & vbCrLf &
" <atributo13></atributo13>" & vbCrLf &
" <codatendente>" & XmlTexto(strItem.sCodAtendente) & "</codatendente>" & vbCrLf &
" <envioGenerico>" & vbCrLf &
"       <param1></param1>" & vbCrLf &
"       <param2></param2>" & vbCrLf &
"       <param3></param3>" & vbCrLf &
"       <param4></param4>" & vbCrLf &
"       <param5></param5>" & vbCrLf &
"                  </envioGenerico>" & vbCrLf &
" </vendaitem>" & vbCrLf)

            Next

            StringXML = StringXML & " </itens>" & vbCrLf &
" </venda>" & vbCrLf
            StringXML = StringXML & MontaLogin(strlogin)
            StringXML = StringXML &
" </fid:InsereVenda>" & vbCrLf &
" </soapenv:Body>" & vbCrLf &
"</soapenv:Envelope>" & vbTab & vbCrLf


        Catch ex As Exception
            Throw New Exception("Erro MontaINseriVenda")

        End Try
        Return StringXML
    End Function

#End Region

#Region "Estruturas"

    ''' <summary>
    ''' Search options for MontaBuscaConsumidor. In a new value every String is Nothing and every
    ''' number is 0, and those zeros are sent as they are.
    ''' </summary>
    Public Structure BUSCACONSUMIDOR
        Dim sFase As String
        Dim iCPF As Long
        Dim iCNPJ As Long
        Dim iCartao As Integer
        Dim sEmail As String
        Dim sTelefone As String
        Dim iCodCliente As Integer
        Dim sGenericoBuscaConsumidor As String
        Dim sLoginFaceBook As String
        Dim sLoginGoogle As String
        Dim sSenha As String
    End Structure

    ''' <summary>
    ''' Input for MontaAtualizaCadastro. In a new value the strings are Nothing and are written as
    ''' empty elements, and the Long and Integer fields are 0 and are written as 0.
    ''' </summary>
    Public Structure Cliente
        Dim sFase As String
        Dim sNome As String
        Dim sCartao As String
        Dim iCPF As Long
        Dim iCNPJ As Long
        Dim sRG As String
        Dim sNomePortado As String
        Dim sGrupo As String
        Dim sSexo As String
        Dim sDataNascimento As String
        Dim iEstadoCivil As Integer
        Dim sTelResidencial As String
        Dim sTelCelular As String
        Dim sTelComercial As String
        Dim sEmail As String
        Dim iProfissao As Integer
        Dim sClienteDesde As String
        Dim sTipoCliente As String
        Dim sEndereco As String
        Dim sNumero As String
        Dim sBairro As String
        Dim sComplemento As String
        Dim sCidade As String
        Dim sEstado As String
        Dim sEstadoCivil As String
        Dim sCep As String
        Dim sCartaoTitular As String
        Dim sBloqueado As String
        Dim sMotivo As String
        Dim sDataAlteracao As String
        Dim sAdesao As String
        Dim sCodIndicador As String
        Dim sCodAtendente As String
        Dim sTokenCadastro As String
        Dim sSenha As String
        Dim sFonteDados As String
        Dim sCanal As String
    End Structure

    ''' <summary>
    ''' One sale line for the InsereVenda and EstornaVendaParcial builders. Because it is a
    ''' structure, reading it from a List gives a copy, so to change a stored line, edit the copy
    ''' and assign it back to the same index.
    ''' </summary>
    Public Structure Item
        Dim sProduto As String
        Dim iIdItem As Integer
        Dim iCodigoPrdouto As Integer
        Dim sCodigoProduto As String
        Dim dQuantidade As Decimal
        Dim dValorBruto As Decimal
        Dim dDescontoValor As Decimal
        Dim dValorLiquido As Decimal
        Dim iEan As Long
        Dim dEstoque As Decimal
        Dim sPontuar As String
        Dim iCanalVendas As Integer
        Dim sCanalVenda As String
        Dim sAtributo1 As String
        Dim sAtributo2 As String
        Dim sCodAtendente As String
        Dim sEnvioGenerico As String
    End Structure

    ''' <summary>
    ''' Store, client, seller and machine identification plus credentials, which MontaLogin writes
    ''' into the dadoslogin block of every request.
    ''' </summary>
    Public Structure Login
        Dim sLogin As String
        Dim sSenha As String
        Dim iIdLoja As Integer
        Dim iIdCliente As Integer
        Dim iCodVendedor As Integer
        Dim sNomeVendedor As String
        Dim iIdMaquina As Integer

    End Structure

    ''' <summary>
    ''' Input for MontaOferta, which writes exactly one vendaitemoferta from these fields; an unset
    ''' iCPF is sent as 0.
    ''' </summary>
    Public Structure OfertaProduto
        Dim sCodigoProduto As String
        Dim dQuantidade As Decimal
        Dim sFase As String
        Dim sCartao As String
        Dim iCPF As Long
        Dim dValor As Decimal
    End Structure

    ''' <summary>
    ''' Sale header shared by the insertion and reversal builders. It is a structure holding a List
    ''' reference, so a copy of a Venda still shares the same item list as the original.
    ''' </summary>
    Public Structure Venda
        Dim sFase As String
        Dim sIdVenda As String
        Dim sIdCliente As String
        Dim iCartao As Integer
        Dim sCartao As String
        Dim dValorTotalBruto As Decimal
        Dim dDescontoTotalValor As Decimal
        Dim dValorTotalLiquido As Decimal
        Dim dValorResgate As Decimal
        Dim sDatahora As String
        Dim sCumpoFiscal As String
        Dim sCupomDesconto As String
        Dim sFormaPagamento As String
        Dim sIndicador As String
        Dim sCodAtendente As String
        Dim sCodVendedor As String
        Dim sPontosTotal As String
        Dim sPontuar As String
        Dim sTokenResgate As String
        ''' <summary>
        ''' Must be created before calling MontaInserePreVenda, MontaInserirVenda or
        ''' MontaExtornoVendaParcial, because each of them reads Count; MontaExtornoVenda does not
        ''' read it.
        ''' </summary>
        Dim strItem As List(Of Item)

    End Structure

#End Region

End Class
