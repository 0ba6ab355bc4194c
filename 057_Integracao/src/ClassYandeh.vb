' Turns the program's stock, customer, product, purchase-invoice (sell-in) and sale (sell-out)
' records into JSON and sends them to a remote REST API, and also requests an access key. Each
' public Shared method fills DataTables whose column names are the JSON field names, has
' Auxiliares.objAUX.MontaJson render one row at a time, and joins the pieces in a StringBuilder
' with brackets and commas placed by hand. Every send goes through ExecutaApi, which sets the TLS
' protocol, posts with WebClient, retries network failures and asks TrataRetorno whether the reply
' means success. When bLog is set, GravaLog writes each request and reply to a per-date file. List
' overloads send one batch request to a plural operation name, and single-record overloads send to
' the singular one.
Imports System.Net
Imports System.Text
Imports System.Windows.Forms

Public Class ClassYandeh

    Private _oComando As Conexao.GenericCommand = New Conexao.GenericCommand
    Private _oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
    Private dsAux As DataSet = New DataSet

    ''' <summary>
    ''' Product record read by CadastraProduto. sEan is required and is sent as sku. sDescricao
    ''' fills name, description and short_description alike, and sLinha becomes a one-entry
    ''' categories array. Once sEan is set, the string members that are sent (sTipo, sMarca,
    ''' sFabricante, sCodFabricante, sVisibilidade) go through ToString, so each must be non-Nothing
    ''' or the call fails with an 'Erro CadastraProduto' exception.
    ''' </summary>
    Public Structure Produto
        Dim sTipo As String
        Dim sEan As String
        Dim sDescricao As String
        Dim sMarca As String
        Dim sFabricante As String
        Dim sCodFabricante As String
        Dim sCnpjFornecedor As String
        Dim sCategoria As String
        Dim sVisibilidade As String
        Dim sLinha As String
        Dim sOrigem As String
        ''' <summary>
        ''' Also decides is_in_stock: a value above zero gives True, and zero or a negative value
        ''' gives False. manage_stock is sent as False either way.
        ''' </summary>
        Dim dEstoque As Decimal
        Dim strFornecedor As Fornecedor
        ''' <summary>
        ''' Read only when dPromo is above zero and both date strings are non-Nothing. Otherwise no
        ''' price_info member is sent, although non-empty dates still go out as the sale start and
        ''' finish timestamps.
        ''' </summary>
        Dim strPromocao As Promocao
        ''' <summary>
        ''' A dimensions member is sent only when sUniTam is non-empty. sUniPeso must then be
        ''' non-Nothing as well.
        ''' </summary>
        Dim strDimensao As Dimensao
        ''' <summary>
        ''' Sent as custom_attributes only when sDscAtributo is non-empty, and sCodAtributo must
        ''' then be non-Nothing.
        ''' </summary>
        Dim strAtributo As Atributo
    End Structure
    ''' <summary>
    ''' Customer record read by CadastraCliente. A customer is sent only when sFantasia is
    ''' non-empty. In that case sNome, sGrupo, sCpf, sSexo, sInscricao and sStatus are read with
    ''' ToString and must be non-Nothing. sCpf goes out as taxvat, sInscricao as state_registry and
    ''' sFantasia as trademark.
    ''' </summary>
    Public Structure Cliente
        Dim sTipo As String
        Dim sNome As String
        Dim sGrupo As String
        Dim sFantasia As String
        Dim sCpf As String
        ''' <summary>
        ''' Expected to hold at least eight characters in year-month-day order with no separators,
        ''' because CadastraCliente cuts it into 4+2+2 pieces. A shorter non-empty value makes
        ''' Substring throw.
        ''' </summary>
        Dim sDataNasc As String
        Dim sDataVenc As String
        Dim sSexo As String
        Dim sInscricao As String
        Dim sStatus As String
        Dim sFornecedor As String
        Dim sOrigem As String
        ''' <summary>
        ''' Sent as mcc_code into a Decimal column.
        ''' </summary>
        Dim dMcc As Decimal
        Dim dCusto As Decimal
        Dim dLimite As Decimal
        ''' <summary>
        ''' Sent as credit_limit only when its bLimite is True.
        ''' </summary>
        Dim strLimite As Limite
        ''' <summary>
        ''' Sent as a one-entry contacts array only when sNome is non-empty. Every other contact
        ''' string that is sent must then be non-Nothing.
        ''' </summary>
        Dim strContao As Contato
        ''' <summary>
        ''' Sent as a one-entry addresses array only when sEndereco is non-empty.
        ''' </summary>
        Dim strEndereco As Endereco
        Dim strPagamento As Pagamento
        Dim strAtributo As Atributo
    End Structure
    ''' <summary>
    ''' Credit block. bLimite decides whether the block is sent at all and is also written as
    ''' manage_credit_limit, so that flag can only go out as True. dCredito becomes credit_amount
    ''' and dSaldo becomes remaining_credit.
    ''' </summary>
    Public Structure Limite
        Dim bLimite As Boolean
        Dim dCredito As Decimal
        Dim dSaldo As Decimal
    End Structure
    Public Structure Fornecedor
        Dim sCnpj As String
    End Structure
    ''' <summary>
    ''' Contact written under contacts. The row always carries an empty phone_ext_number, False for
    ''' mobile_whatsapp and True for is_default, rather than values taken from this structure.
    ''' </summary>
    Public Structure Contato
        Dim sTipo As String
        Dim sNome As String
        Dim sEmail As String
        Dim sDDD As String
        Dim sFone As String
        Dim sRamal As String
        Dim sDDDcel As String
        Dim sCelular As String
        Dim sFlgWhats As String
        Dim sPadrao As String
    End Structure
    ''' <summary>
    ''' Address written under addresses. sCep goes out as zipcode, sUf as state, sComplemento as
    ''' address_extra, and bPadrao as the Boolean is_default.
    ''' </summary>
    Public Structure Endereco
        Dim sTipo As String
        Dim sEndereco As String
        Dim sNumero As String
        Dim sComplemento As String
        Dim sBairro As String
        Dim sCep As String
        Dim sCidade As String
        Dim sUf As String
        Dim sPais As String
        Dim bPadrao As Boolean
    End Structure
    ''' <summary>
    ''' A single code/value pair used for both customers and products, so each record can carry at
    ''' most one custom attribute.
    ''' </summary>
    Public Structure Atributo
        Dim sCodAtributo As String
        Dim sDscAtributo As String
    End Structure
    ''' <summary>
    ''' Promotional pricing. dValor is sent as price and dPromo as special_price. The date strings
    ''' pass through unchanged, both as special_price_from/special_price_to and as the product's
    ''' sale_start/sale_finish timestamps.
    ''' </summary>
    Public Structure Promocao
        Dim sDtInicio As String
        Dim sDtFinal As String
        Dim dValor As Decimal
        Dim dPromo As Decimal
    End Structure
    ''' <summary>
    ''' dPeso and sUniPeso become weight and weight_unit. dLargura, dComprimento and dAltura fill
    ''' the width, length and height columns, and sUniTam becomes measurement_unit.
    ''' measurement_quantity is always sent as 0.
    ''' </summary>
    Public Structure Dimensao
        Dim sUniPeso As String
        Dim sUniTam As String
        Dim dPeso As Decimal
        Dim dLargura As Decimal
        Dim dComprimento As Decimal
        Dim dAltura As Decimal
    End Structure
    ''' <summary>
    ''' Connection data handed to every sender. sUrl is the base to which ExecutaApi appends the
    ''' operation name, and sToken is placed unchanged in the Authorization header.
    ''' </summary>
    Public Structure DadosApi
        Dim sUrl As String
        Dim sToken As String
        Dim sCnpj As String
        Dim sId As String
    End Structure
    ''' <summary>
    ''' A sale for SellOut. A Nothing sNroVda only means the sale is not sent. sCcf is sent as
    ''' receipt_number, sTerminal as checkout_id, sNroDispositivo as device_id and sCpfVendedor as
    ''' seller_id. sDtVenda is the sellout_timestamp, and after reformatting it also names the log
    ''' file.
    ''' </summary>
    Public Structure DadosSellOut
        Dim sId As String
        Dim sDtVenda As String
        Dim sNomeOperador As String
        Dim sNomeVendedor As String
        Dim sCnpjLoja As String
        Dim sCpfComprador As String
        Dim sTerminal As String
        Dim sNroVda As String
        Dim sSerie As String
        Dim sCoo As String
        Dim sCcf As String
        Dim sChave As String
        Dim sNroDispositivo As String
        Dim sCpfVendedor As String
        Dim sCanc As String
        Dim sOperacao As String
        Dim sTransacao As String
        Dim sTipo As String
        Dim sOrigem As String
        Dim dAcrescimo As Decimal
        Dim dDesconto As Decimal
        Dim dSubTotal As Decimal
        Dim dTotal As Decimal
        Dim dFrete As Decimal
        Dim dIpi As Decimal
        ''' <summary>
        ''' Must be a non-Nothing list, because the senders read Count directly.
        ''' </summary>
        Dim strItens As List(Of Itens)
        Dim strPagamento As List(Of Pagamento)
    End Structure
    ''' <summary>
    ''' A purchase invoice for SellIn. sNroNota decides whether the invoice is sent and goes out as
    ''' nfe_number. net_total is not a member here; it is derived from dTotal minus dFrete, dSeguro
    ''' and dOutrasDesp. sDtNota is sent as sellin_timestamp and, reformatted, names the log file.
    ''' </summary>
    Public Structure DadosSellin
        Dim sId As String
        Dim sBin As String
        Dim sDtNota As String
        Dim sCnpjLoja As String
        Dim sCpfVendedor As String
        Dim sNroVda As String
        Dim sNroNota As String
        Dim sSerie As String
        Dim sChave As String
        Dim sCnpjFornecedor As String
        Dim sCanc As String
        Dim sOrigem As String
        Dim dAcrescimo As Decimal
        Dim dDesconto As Decimal
        Dim dTotal As Decimal
        Dim dFrete As Decimal
        Dim dImposto As Decimal
        Dim dIcms As Decimal
        Dim dIpi As Decimal
        Dim dSeguro As Decimal
        Dim dOutrasDesp As Decimal
        ''' <summary>
        ''' Must be non-Nothing whenever the invoice is sent, because Count is read without a check.
        ''' </summary>
        Dim strItens As List(Of Itens)
        Dim strPagamento As List(Of Pagamento)
    End Structure
    ''' <summary>
    ''' One line of a sale or invoice. sCodProd fills both code and the ean column (sell-in) or sku
    ''' column (sell-out). Sell-in sends dQtdPed × dValorItem as both gross and net total, e.g. 3 ×
    ''' 2.50 = 7.50. Sell-out sends the quantity and unit value without computing a total.
    ''' </summary>
    Public Structure Itens
        Dim sCodProd As String
        Dim sIsbn As String
        Dim sDscProd As String
        Dim sUnidade As String
        Dim sCanc As String
        Dim dQtdPed As Decimal
        Dim dValorItem As Decimal
        Dim dDesconto As Decimal
        Dim dAcrescimo As Decimal
        Dim dTotal As Decimal
        Dim dIcms As Decimal
        Dim dIpi As Decimal
        Dim dFrete As Decimal
        Dim dPis As Decimal
        Dim dCofins As Decimal
        Dim dicmsst As Decimal
        Dim dFcp As Decimal
        ''' <summary>
        ''' Sent only by sell-out, into a cfop column typed Decimal.
        ''' </summary>
        Dim iCfop As Int32
    End Structure
    ''' <summary>
    ''' A payment. sBandeira goes out as ccflag_id and sCodPagto as operation_id. sCodPagto also
    ''' picks which strParcela entries are written as this payment's installments.
    ''' </summary>
    Public Structure Pagamento
        Dim sMetodo As String
        Dim sCondicao As String
        Dim sBandeira As String
        Dim sCodFin As String
        Dim sNsu As String
        Dim sAutorizacao As String
        Dim sBin As String
        Dim sCodPagto As String
        Dim strParcela As List(Of Parcela)
    End Structure
    ''' <summary>
    ''' Installment of a payment, written only when its sCodPagto equals the parent Pagamento's
    ''' sCodPagto. dValor is formatted with ToString and any ',' becomes '.', so 12,50 under a
    ''' comma-decimal culture goes out as 12.50.
    ''' </summary>
    Public Structure Parcela
        Dim sCodPagto As String
        Dim iParcela As Int32
        Dim iPrazo As Int32
        Dim dValor As Decimal
    End Structure
    ''' <summary>
    ''' Stock update for AtuEstoque. sEan is sent as sku, dQtdEst as quantity and bEstoque as
    ''' is_in_stock.
    ''' </summary>
    Public Structure Estoque
        Dim sEan As String
        Dim sOrigem As String
        Dim dQtdEst As Decimal
        Dim bEstoque As Boolean
        ''' <summary>
        ''' A Boolean despite its prefix. It is sent as manage_stock.
        ''' </summary>
        Dim dGerencial As Boolean
    End Structure


    ''' <summary>
    ''' Sends every stock entry with a non-empty sEan in a single PUT to 'inventorys'. Each entry
    ''' becomes the MontaJson text wrapped in its own brackets, and the batch gets one outer pair.
    ''' Entries A and B give '[[A]', then ',[B]', then ']' on separate lines. Returns ExecutaApi's
    ''' result. When no entry qualifies, no request is made and the result is False.
    ''' </summary>
    Public Shared Function AtuEstoque(ByVal wTela As IWin32Window, ByVal strApi As DadosApi, ByVal strEstoque As List(Of Estoque), ByVal bLog As Boolean, ByVal sData As String) As Boolean
        'Passando dados do estoque como parametro
        'apenas CODIGO DE BARRAS(EAN) e QUANTIDADE
        Dim dt As New DataTable
        Dim sJSON As String = Nothing
        ' Converting String.Empty to a Char array and back gives an empty string. The same idiom
        ' initialises many strings in this class.
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sbRetorno As New StringBuilder
        Dim sbComando As New StringBuilder

        Try
            AtuEstoque = False
            Dim sCodMotivoRetorno As String = String.Empty, sDscMotivoRetorno As New String(CType(String.Empty, Char()))

            ' Column order must match the Rows.Add argument order below. The Boolean and Decimal
            ' DataTypes keep those values typed in the row handed to MontaJson.
            dt.Columns.Add("sku")
            dt.Columns.Add("manage_stock")
            dt.Columns.Item("manage_stock").DataType = GetType(Boolean)
            dt.Columns.Add("quantity")
            dt.Columns.Item("quantity").DataType = GetType(Decimal)
            dt.Columns.Add("is_in_stock")
            dt.Columns.Item("is_in_stock").DataType = GetType(Boolean)
            dt.Columns.Add("origem_coleta")

            ' The table is reused for every entry, so Rows(0) below always refers to the entry
            ' being handled.
            For i As Integer = 0 To strEstoque.Count - 1
                dt.Rows.Clear()
                ' An entry with a Nothing or empty sEan is skipped silently and does not affect
                ' the commas or brackets.
                If Not strEstoque(i).sEan Is Nothing AndAlso strEstoque(i).sEan <> String.Empty Then
                    If Not strEstoque(i).sOrigem Is Nothing AndAlso strEstoque(i).sOrigem <> String.Empty Then
                        Dim sNew = strEstoque(i)
                    End If

                    With strEstoque(i)
                        ' The four values fill the first four columns in order: sku, manage_stock,
                        ' quantity, is_in_stock.
                        dt.Rows.Add(.sEan, .dGerencial, .dQtdEst, .bEstoque)
                    End With

                    sJSONItem = String.Empty
                    ' The outer '[' goes only before the first fragment actually written. Also
                    ' checking that the builder is empty keeps this correct when leading entries
                    ' were skipped.
                    If i = 0 OrElse sbComando.ToString = String.Empty Then
                        sJSONItem = "["
                    End If
                    ' Separates this entry from the ones already in the builder. It is never
                    ' written before the first entry.
                    If sbComando.ToString <> String.Empty Then
                        sbComando.Append(",")
                    End If
                    ' This uses '+=', not '=', so the outer '[' set above stays in front of the
                    ' first entry's own bracket.
                    sJSONItem += "[" & Auxiliares.objAUX.MontaJson(dt.Rows(0), False) & "]"
                    sbComando.AppendLine(sJSONItem)
                End If
            Next


            ' The closing bracket is added only when something was written, so an empty batch
            ' sends no request.
            If sbComando.ToString.Trim <> String.Empty Then
                sbComando.AppendLine("]")
                ' sData is handed on only so GravaLog can pick the log file's date.
                AtuEstoque = ExecutaApi(wTela, sData, "inventorys", sbComando, sbRetorno, strApi, "PUT", bLog)
            End If

        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro AtuEstoque" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Single-entry variant. It builds one row the same way and PUTs '[' + MontaJson text + ']' to
    ''' the singular 'inventory' operation. An entry whose sEan is Nothing or empty sends nothing,
    ''' and the result stays False.
    ''' </summary>
    Public Shared Function AtuEstoque(ByVal wTela As IWin32Window, ByVal strApi As DadosApi, ByVal strEstoque As Estoque, ByVal bLog As Boolean, ByVal sData As String) As Boolean
        'Passando dados do estoque como parametro
        'apenas CODIGO DE BARRAS(EAN) e QUANTIDADE
        Dim dt As New DataTable
        Dim sJSON As String = Nothing
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sbRetorno As New StringBuilder
        Dim sbComando As New StringBuilder

        Try
            AtuEstoque = False
            Dim sCodMotivoRetorno As String = String.Empty, sDscMotivoRetorno As New String(CType(String.Empty, Char()))

            ' The DataTable columns are created only for an entry that will be sent, so nothing is
            ' set up for an empty sEan.
            If Not strEstoque.sEan Is Nothing AndAlso strEstoque.sEan <> String.Empty Then
                dt.Columns.Add("sku")
                dt.Columns.Add("manage_stock")
                dt.Columns.Item("manage_stock").DataType = GetType(Boolean)
                dt.Columns.Add("quantity")
                dt.Columns.Item("quantity").DataType = GetType(Decimal)
                dt.Columns.Add("is_in_stock")
                dt.Columns.Item("is_in_stock").DataType = GetType(Boolean)
                dt.Columns.Add("origem_coleta")

                If Not strEstoque.sOrigem Is Nothing AndAlso strEstoque.sOrigem <> String.Empty Then
                End If

                With strEstoque
                    dt.Rows.Add(.sEan, .dGerencial, .dQtdEst, .bEstoque)
                End With

                ' One entry is still wrapped in brackets, so the body is a one-element array
                ' rather than a bare object.
                sJSONItem = "[" & Auxiliares.objAUX.MontaJson(dt.Rows(0), False) & "]"
                sbComando.AppendLine(sJSONItem)

                If sbComando.ToString.Trim <> String.Empty Then
                    AtuEstoque = ExecutaApi(wTela, sData, "inventory", sbComando, sbRetorno, strApi, "PUT", bLog)
                End If
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro AtuEstoque" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' POSTs every customer with a non-empty sFantasia to 'customers' in one request. For each
    ''' customer, five DataTables are cleared and refilled so Rows(0) holds only that customer. The
    ''' main row's text has ']' and '}' removed, optional contacts, addresses, credit_limit and
    ''' custom_attributes members are appended, and a '}' closes the object. The objects sit
    ''' comma-separated inside one outer array. When no customer qualifies, the result is True and
    ''' no request is made.
    ''' </summary>
    Public Shared Function CadastraCliente(ByVal wTela As IWin32Window, ByVal strApi As DadosApi, ByVal strClientes As List(Of Cliente), ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        ' One table per JSON part. Each holds at most one row per customer, so every nested array
        ' is sent with a single element.
        Dim dtCliente As New DataTable, dtContato As New DataTable, dtEndereco As New DataTable, dtLimite As New DataTable, dtAtributo As New DataTable
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sTpCliente As New String(CType(String.Empty, Char()))
        Dim sDataNasc As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))
        ' A trail of the steps reached. It is added to the exception message, so a failure shows
        ' the last block that ran.
        Dim sLog = New String(CType(String.Empty, Char()))

        Try
            CadastraCliente = False
            sLog += " CADASTRA CLIENTE " + vbNewLine
            dtCliente.Columns.Add("type")
            dtCliente.Columns.Add("name")
            dtCliente.Columns.Add("customer_group")
            dtCliente.Columns.Add("trademark")
            dtCliente.Columns.Add("taxvat")
            dtCliente.Columns.Add("date_of_birth")
            dtCliente.Columns.Add("gender")
            dtCliente.Columns.Add("state_registry")
            dtCliente.Columns.Add("status")
            dtCliente.Columns.Add("is_supplier")
            dtCliente.Columns("is_supplier").DataType = GetType(Boolean)
            dtCliente.Columns.Add("mcc_code")
            dtCliente.Columns("mcc_code").DataType = GetType(Decimal)
            dtCliente.Columns.Add("transaction_tax")
            dtCliente.Columns("transaction_tax").DataType = GetType(Decimal)
            dtCliente.Columns.Add("origem_coleta")

            'CONTATO
            dtContato.Columns.Add("contact_type")
            dtContato.Columns.Add("name")
            dtContato.Columns.Add("email")
            dtContato.Columns.Add("phone_area_code")
            dtContato.Columns.Add("phone_number")
            dtContato.Columns.Add("phone_ext_number")
            dtContato.Columns.Add("mobile_area_code")
            dtContato.Columns.Add("mobile_phone_number")
            dtContato.Columns.Add("mobile_whatsapp")
            dtContato.Columns("mobile_whatsapp").DataType = GetType(Boolean)
            dtContato.Columns.Add("is_default")
            dtContato.Columns("is_default").DataType = GetType(Boolean)
            'ENDERECO
            dtEndereco.Columns.Add("address_type")
            dtEndereco.Columns.Add("address")
            dtEndereco.Columns.Add("address_number")
            dtEndereco.Columns.Add("address_extra")
            dtEndereco.Columns.Add("neighborhood")
            dtEndereco.Columns.Add("zipcode")
            dtEndereco.Columns.Add("city")
            dtEndereco.Columns.Add("state")
            dtEndereco.Columns.Add("country")
            dtEndereco.Columns.Add("is_default")
            dtEndereco.Columns("is_default").DataType = GetType(Boolean)
            'LIMITE
            dtLimite.Columns.Add("manage_credit_limit")
            dtLimite.Columns("manage_credit_limit").DataType = GetType(Boolean)
            dtLimite.Columns.Add("credit_amount")
            dtLimite.Columns("credit_amount").DataType = GetType(Decimal)
            dtLimite.Columns.Add("remaining_credit")
            dtLimite.Columns("remaining_credit").DataType = GetType(Decimal)
            'ATRIBUTO
            dtAtributo.Columns.Add("attribute_code")
            dtAtributo.Columns.Add("value")

            ' All five tables are cleared first, so a part missing from this customer cannot reuse
            ' the previous customer's row.
            For i As Integer = 0 To strClientes.Count - 1
                dtCliente.Rows.Clear()
                dtContato.Rows.Clear()
                dtAtributo.Rows.Clear()
                dtLimite.Rows.Clear()
                dtEndereco.Rows.Clear()
                ' Reset for each customer, so an error message only describes the customer that
                ' failed.
                sLog = String.Empty
                sLog += " INICIO " + vbNewLine

                With strClientes(i)

                    ' Customers without a trade name are left out of the batch and do not count
                    ' toward the outer brackets.
                    If Not .sFantasia Is Nothing AndAlso .sFantasia <> String.Empty Then
                        sLog += " FANTASIA " + vbNewLine
                        sTpCliente = strClientes(i).sTipo

                        sDataNasc = String.Empty

                        If Not strClientes(i).sDataNasc Is Nothing AndAlso strClientes(i).sDataNasc <> String.Empty Then
                            ' Joins characters 0-3, 4-5 and 6-7 with hyphens, e.g. 'abcdefgh'
                            ' becomes 'abcd-ef-gh'. A non-empty value shorter than eight
                            ' characters throws here.
                            sDataNasc = strClientes(i).sDataNasc.ToString.Substring(0, 4) & "-" & strClientes(i).sDataNasc.ToString.Substring(4, 2) & "-" & strClientes(i).sDataNasc.ToString.Substring(6, 2)
                        End If

                        sLog += " DATA " + vbNewLine

                        ' A Nothing or empty origin is replaced by the fixed default tag before it
                        ' is sent as origem_coleta.
                        If strClientes(i).sOrigem Is Nothing OrElse strClientes(i).sOrigem = String.Empty Then
                            sOrigem = "API|WELSAREL"
                        Else
                            sOrigem = strClientes(i).sOrigem
                        End If

                        sLog += " ORIGEM " + vbNewLine

                        ' COMANDO PARA DADOS DO CLIENTE
                        dtCliente.Rows.Add(sTpCliente, _
                                                   strClientes(i).sNome.ToString, _
                                                   strClientes(i).sGrupo.ToString, _
                                                   strClientes(i).sFantasia.ToString, _
                                                   strClientes(i).sCpf.ToString, _
                                                   sDataNasc, _
                                                   strClientes(i).sSexo.ToString, _
                                                   strClientes(i).sInscricao.ToString, _
                                                   strClientes(i).sStatus.ToString, _
                                                   False, _
                                                   strClientes(i).dMcc, _
                                                   0, _
                                                   sOrigem)

                        ' The row above always sends is_supplier as False and transaction_tax as
                        ' 0. If any field read with ToString is Nothing, the
                        ' NullReferenceException ends up in the 'Erro CadastraCliente' message
                        ' together with the sLog trail.
                        sLog += " CLIENTE " + vbNewLine

                        ' COMANDO PARA CONTATO DO CLIENTE
                        If (strClientes(i).strContao.sNome IsNot Nothing AndAlso strClientes(i).strContao.sNome.ToString <> String.Empty) Then
                            sLog += " CONTATO " + vbNewLine


                            ' The contact row's sTipo, sEmail, sDDD, sFone, sDDDcel and sCelular
                            ' are all read with ToString, so each must be non-Nothing once a
                            ' contact name is given.
                            dtContato.Rows.Add(strClientes(i).strContao.sTipo.ToString, _
                                                        strClientes(i).strContao.sNome.ToString, _
                                                        strClientes(i).strContao.sEmail.ToString, _
                                                        strClientes(i).strContao.sDDD.ToString, _
                                                        strClientes(i).strContao.sFone.ToString, _
                                                        "", _
                                                        strClientes(i).strContao.sDDDcel.ToString, _
                                                        strClientes(i).strContao.sCelular.ToString, _
                                                        False, _
                                                        True)
                        End If

                        ' COMANDO PARA ENDERECO DO CLIENTE
                        If Not strClientes(i).strEndereco.sEndereco Is Nothing AndAlso strClientes(i).strEndereco.sEndereco <> String.Empty Then
                            sLog += " ENDERECO " + vbNewLine

                            ' Every address string is read with ToString, so once sEndereco is set
                            ' the other address fields must be non-Nothing too.
                            dtEndereco.Rows.Add(strClientes(i).strEndereco.sTipo.ToString, _
                                                    strClientes(i).strEndereco.sEndereco.ToString, _
                                                    strClientes(i).strEndereco.sNumero.ToString, _
                                                    strClientes(i).strEndereco.sComplemento.ToString, _
                                                    strClientes(i).strEndereco.sBairro.ToString, _
                                                    strClientes(i).strEndereco.sCep.ToString, _
                                                    strClientes(i).strEndereco.sCidade.ToString, _
                                                    strClientes(i).strEndereco.sUf.ToString, _
                                                    strClientes(i).strEndereco.sPais.ToString, _
                                                    strClientes(i).strEndereco.bPadrao)
                        End If


                        ' COMANDO PARA LIMITE DO CLIENTE
                        If strClientes(i).strLimite.bLimite = True Then
                            sLog += " LIMITE " + vbNewLine

                            ' This is only reached when bLimite is True, so manage_credit_limit is
                            ' always written as True.
                            dtLimite.Rows.Add(strClientes(i).strLimite.bLimite, _
                                                 strClientes(i).strLimite.dCredito, _
                                                 strClientes(i).strLimite.dSaldo)
                        End If

                        ' COMANDO PARA ATRIBUTO DO CLIENTE
                        If Not strClientes(i).strAtributo.sCodAtributo Is Nothing AndAlso strClientes(i).strAtributo.sCodAtributo <> String.Empty Then
                            sLog += " ATRIBUTO " + vbNewLine

                            ' sDscAtributo is read with ToString here, so it must be non-Nothing
                            ' whenever sCodAtributo is set.
                            dtAtributo.Rows.Add(strClientes(i).strAtributo.sCodAtributo.ToString, _
                                           strClientes(i).strAtributo.sDscAtributo.ToString)
                        End If

                        sJSONItem = String.Empty
                        ' The outer '[' is written only before the first customer actually
                        ' written. The builder check covers customers skipped at the start.
                        If i = 0 OrElse sbComando.ToString = String.Empty Then
                            sJSONItem = "["
                        End If
                        sLog += " CLIENTE ROWS(0) " + vbNewLine

                        sJSONItem += Auxiliares.objAUX.MontaJson(dtCliente.Rows(0), False)
                        ' Removing every ']' and '}' leaves the customer object open, so the
                        ' nested members below can be added inside it. The '}' written at the end
                        ' of the customer closes it.
                        sJSONItem = sJSONItem.Replace("]", "").Replace("}", "")
                        If sbComando.ToString <> String.Empty Then
                            ' The comma that separates customer objects is written before the
                            ' object, never after it.
                            sbComando.Append(",")
                        End If
                        sbComando.AppendLine(sJSONItem)

                        ' Each optional member below begins with its own comma, which is valid
                        ' because the customer fields always come first.
                        If dtContato.Rows.Count > 0 Then
                            sLog += " CONTATO ROWS(0) " + vbNewLine

                            sbComando.Append(",")
                            sbComando.Append("""contacts"":[")
                            sJSONItem = Auxiliares.objAUX.MontaJson(dtContato.Rows(0), False) & "]"
                            sbComando.AppendLine(sJSONItem)
                        End If

                        If dtEndereco.Rows.Count > 0 Then
                            sLog += " ENDERECO ROWS(0) " + vbNewLine

                            sbComando.Append(",")
                            sbComando.Append("""addresses"":[")
                            sJSONItem = Auxiliares.objAUX.MontaJson(dtEndereco.Rows(0), False) & "]"
                            sbComando.AppendLine(sJSONItem)
                        End If

                        ' credit_limit is written as a single object, while contacts, addresses
                        ' and custom_attributes are arrays.
                        If dtLimite.Rows.Count > 0 Then
                            sLog += " CREDITO ROWS(0) " + vbNewLine

                            sbComando.Append(",")
                            sbComando.Append("""credit_limit"":")
                            sJSONItem = Auxiliares.objAUX.MontaJson(dtLimite.Rows(0), False)
                            sbComando.AppendLine(sJSONItem)
                        End If

                        If dtAtributo.Rows.Count > 0 Then
                            sLog += " ATRIBUTO ROWS(0) " + vbNewLine

                            sbComando.Append(",")
                            sbComando.Append("""custom_attributes"":[")
                            sJSONItem = Auxiliares.objAUX.MontaJson(dtAtributo.Rows(0), False) & "]"
                            sbComando.AppendLine(sJSONItem)
                        End If
                        ' Closes the customer object left open by the stripped main row.
                        sbComando.AppendLine("}")
                    End If
                End With

            Next

            If sbComando.ToString.Trim <> String.Empty Then
                ' The outer array is closed only when at least one customer was written.
                sbComando.AppendLine("]")
                sLog += " ENVIO " + vbNewLine

                ' An empty date is passed, so GravaLog names the log file after the company
                ' billing date.
                CadastraCliente = ExecutaApi(wTela, String.Empty, "customers", sbComando, sbRetorno, strApi, "POST", bLog)

            Else
                ' A batch in which no customer qualifies counts as success.
                CadastraCliente = True
            End If

        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro CadastraCliente" & vbNewLine & ex.Message & vbNewLine & sLog)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' POSTs every product with a non-empty sEan to 'products' in one request. Each object is built
    ''' like a customer: the main row with ']' and '}' removed, then optional categories,
    ''' price_info, dimensions and custom_attributes members, then an inventory member, then '}'.
    ''' Inventory is always present because the stock table always gets a row. There is no default
    ''' for an empty sVisibilidade here, so it must be non-Nothing. An empty batch returns False.
    ''' </summary>
    Public Shared Function CadastraProduto(ByVal wTela As IWin32Window, ByVal strApi As DadosApi, ByVal strProdutos As List(Of Produto), ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtProduto As New DataTable, dtPreco As New DataTable, dtDimensao As New DataTable, dtMeta As New DataTable, dtEstoque As New DataTable, dtAtributo As New DataTable
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sDataIni As New String(CType(String.Empty, Char()))
        Dim sDataFin As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))

        Try
            CadastraProduto = False
            dtProduto.Columns.Add("product_type")
            dtProduto.Columns.Add("sku")
            dtProduto.Columns.Add("name")
            dtProduto.Columns.Add("brand")
            dtProduto.Columns.Add("description")
            dtProduto.Columns.Add("short_description")
            dtProduto.Columns.Add("manufacturer")
            dtProduto.Columns.Add("manufacturer_code")
            dtProduto.Columns.Add("current_supplier")
            dtProduto.Columns.Add("suppliers")
            dtProduto.Columns.Add("categories")
            dtProduto.Columns.Add("visibility")
            dtProduto.Columns.Add("related_products")
            dtProduto.Columns.Add("sale_start_timestamp")
            dtProduto.Columns.Add("sale_finish_timestamp")
            dtProduto.Columns.Add("status")
            dtProduto.Columns.Add("origem_coleta")

            dtPreco.Columns.Add("price")
            dtPreco.Columns.Item("price").DataType = GetType(Decimal)
            dtPreco.Columns.Add("special_price")
            dtPreco.Columns("special_price").DataType = GetType(Decimal)
            dtPreco.Columns.Add("special_price_from")
            dtPreco.Columns.Add("special_price_to")


            dtDimensao.Columns.Add("weight")
            dtDimensao.Columns.Item("weight").DataType = GetType(Decimal)
            dtDimensao.Columns.Add("weight_unit")
            dtDimensao.Columns.Add("width_centimeter")
            dtDimensao.Columns.Item("width_centimeter").DataType = GetType(Decimal)
            dtDimensao.Columns.Add("length_centimeter")
            dtDimensao.Columns.Item("length_centimeter").DataType = GetType(Decimal)
            dtDimensao.Columns.Add("height_centimeter")
            dtDimensao.Columns.Item("height_centimeter").DataType = GetType(Decimal)
            dtDimensao.Columns.Add("measurement_unit")
            dtDimensao.Columns.Add("measurement_quantity")
            dtDimensao.Columns.Item("measurement_quantity").DataType = GetType(Decimal)


            dtMeta.Columns.Add("meta_title")
            dtMeta.Columns.Add("meta_description")
            dtMeta.Columns.Add("meta_keywords")

            dtEstoque.Columns.Add("manage_stock")
            dtEstoque.Columns.Item("manage_stock").DataType = GetType(Boolean)
            dtEstoque.Columns.Add("quantity")
            dtEstoque.Columns.Item("quantity").DataType = GetType(Decimal)
            dtEstoque.Columns.Add("is_in_stock")
            dtEstoque.Columns.Item("is_in_stock").DataType = GetType(Boolean)


            dtAtributo.Columns.Add("attribute_code")
            dtAtributo.Columns.Add("value")

            ' The six tables are cleared per product so Rows(0) always belongs to the current one.
            For i As Integer = 0 To strProdutos.Count - 1
                dtProduto.Rows.Clear()
                dtPreco.Rows.Clear()
                dtDimensao.Rows.Clear()
                dtMeta.Rows.Clear()
                dtEstoque.Rows.Clear()
                dtAtributo.Rows.Clear()

                ' A product without sEan is skipped and does not affect the brackets or commas.
                If Not strProdutos(i).sEan Is Nothing AndAlso strProdutos(i).sEan <> String.Empty Then
                    With strProdutos(i)
                        sDataIni = String.Empty
                        sDataFin = String.Empty

                        ' Only non-empty promotion dates reach sale_start_timestamp and
                        ' sale_finish_timestamp; otherwise those fields are sent empty.
                        If Not .strPromocao.sDtInicio Is Nothing AndAlso .strPromocao.sDtInicio <> String.Empty Then
                            sDataIni = .strPromocao.sDtInicio
                        End If

                        If Not .strPromocao.sDtFinal Is Nothing AndAlso .strPromocao.sDtFinal <> String.Empty Then
                            sDataFin = .strPromocao.sDtFinal
                        End If

                        ' A Nothing or empty origin is replaced by the fixed default tag sent as
                        ' origem_coleta.
                        If .sOrigem Is Nothing OrElse .sOrigem = String.Empty Then
                            sOrigem = "API|WELSAREL"
                        Else
                            sOrigem = .sOrigem
                        End If
                        ' COMANDO PARA DADOS DO PRODUTO
                        dtProduto.Rows.Add(.sTipo.ToString, _
                                                   .sEan.ToString, _
                                                   .sDescricao.ToString, _
                                                   .sMarca.ToString, _
                                                   .sDescricao.ToString, _
                                                   .sDescricao.ToString, _
                                                   .sFabricante.ToString, _
                                                   .sCodFabricante.ToString, _
                                                   String.Empty, _
                                                   String.Empty, _
                                                   String.Empty, _
                                                   .sVisibilidade.ToString, _
                                                   String.Empty, _
                                                   sDataIni, _
                                                   sDataFin, _
                                                   "A", _
                                                   sOrigem)

                        ' Empty date strings still pass this test, because only Nothing blocks it.
                        ' Example: dPromo 9.90 with both dates set sends price dValor and
                        ' special_price 9.90, with the two dates as the special price period.
                        If .strPromocao.dPromo > 0 AndAlso .strPromocao.sDtInicio IsNot Nothing AndAlso .strPromocao.sDtFinal IsNot Nothing Then
                            'COMANDO PARA PRECO DO PRODUTO
                            dtPreco.Rows.Add(.strPromocao.dValor, _
                                                   .strPromocao.dPromo, _
                                                   .strPromocao.sDtInicio.ToString, _
                                                   .strPromocao.sDtFinal.ToString)
                        End If

                        ' With sUniTam set, sUniPeso is read with ToString and must be
                        ' non-Nothing.
                        If Not .strDimensao.sUniTam Is Nothing AndAlso .strDimensao.sUniTam <> String.Empty Then
                            'COMANDO PARA DIMENSAO DO PRODUTO
                            dtDimensao.Rows.Add(.strDimensao.dPeso, _
                                                    .strDimensao.sUniPeso.ToString, _
                                                    .strDimensao.dLargura, _
                                                    .strDimensao.dComprimento, _
                                                    .strDimensao.dAltura, _
                                                    .strDimensao.sUniTam.ToString, _
                                                    0)
                        End If

                        ' manage_stock is always False. is_in_stock is True only above zero, so 5
                        ' gives True while 0 or -2 give False. The quantity itself is sent
                        ' unchanged.
                        If .dEstoque > 0 Then
                            'COMANDO PARA ESTOQUE DO PRODUTO
                            dtEstoque.Rows.Add(False, _
                                               .dEstoque, _
                                               True)
                        Else
                            'COMANDO PARA ESTOQUE DO PRODUTO
                            dtEstoque.Rows.Add(False, _
                                           .dEstoque, _
                                           False)
                        End If

                        ' The test is on the value, but the code is read with ToString, so
                        ' sCodAtributo must also be non-Nothing.
                        If Not .strAtributo.sDscAtributo Is Nothing AndAlso .strAtributo.sDscAtributo <> String.Empty Then
                            'COMANDO PARA ATRIBUTO DO PRODUTO
                            dtAtributo.Rows.Add(.strAtributo.sCodAtributo.ToString, _
                                           .strAtributo.sDscAtributo.ToString)
                        End If

                    End With

                    sJSONItem = String.Empty
                    ' The outer '[' is written before the first product actually written,
                    ' including when earlier products were skipped.
                    If i = 0 OrElse sbComando.ToString = String.Empty Then
                        sJSONItem = "["
                    End If
                    sJSONItem += Auxiliares.objAUX.MontaJson(dtProduto.Rows(0), False)
                    ' Stripping ']' and '}' keeps the product object open for the members appended
                    ' below.
                    sJSONItem = sJSONItem.Replace("]", "").Replace("}", "")
                    If sbComando.ToString <> String.Empty Then
                        sbComando.Append(",")
                    End If
                    sbComando.AppendLine(sJSONItem)

                    If Not strProdutos(i).sLinha Is Nothing AndAlso strProdutos(i).sLinha <> String.Empty Then
                        sbComando.Append(",")
                        ' sLinha is placed between the quotes exactly as given, as the only
                        ' category.
                        sbComando.AppendLine("""categories"": [""" & strProdutos(i).sLinha & """]")
                    End If

                    If dtPreco.Rows.Count > 0 Then
                        sbComando.Append(",")
                        ' price_info is written as a single object; dimensions and
                        ' custom_attributes are wrapped in arrays.
                        sbComando.Append("""price_info"":")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtPreco.Rows(0), False)
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtDimensao.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""dimensions"":[")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtDimensao.Rows(0), False) & "]"
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtEstoque.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""inventory"":")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtEstoque.Rows(0), False)
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtAtributo.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""custom_attributes"":[")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtAtributo.Rows(0), False) & "]"
                        sbComando.AppendLine(sJSONItem)
                    End If

                    ' Closes this product's object.
                    sbComando.Append("}")
                End If

            Next

            ' The builder is non-empty only when at least one product was written, so the closing
            ' bracket and the request depend on that.
            If sbComando.ToString <> String.Empty Then
                sbComando.Append("]")
                CadastraProduto = ExecutaApi(wTela, String.Empty, "products", sbComando, sbRetorno, strApi, "POST", bLog)
            End If

        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro CadastraProduto" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Single-product variant that POSTs to 'product'. It uses 'B' when sVisibilidade is empty and
    ''' writes no outer array. It removes '[' as well as ']' and '}' from the main row, so the body
    ''' is one object. An empty sEan returns False without a request.
    ''' </summary>
    Public Shared Function CadastraProduto(ByVal wTela As IWin32Window, ByVal strApi As DadosApi, ByVal strProduto As Produto, ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtProduto As New DataTable, dtPreco As New DataTable, dtDimensao As New DataTable, dtMeta As New DataTable, dtEstoque As New DataTable, dtAtributo As New DataTable
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sDataIni As New String(CType(String.Empty, Char()))
        Dim sDataFin As New String(CType(String.Empty, Char()))
        Dim sCodMotivoRetorno As String = String.Empty, sDscMotivoRetorno As New String(CType(String.Empty, Char()))

        Try
            CadastraProduto = False
            ' Tables are set up only when there is a product to send.
            If Not strProduto.sEan Is Nothing AndAlso strProduto.sEan <> String.Empty Then

                dtProduto.Columns.Add("product_type")
                dtProduto.Columns.Add("sku")
                dtProduto.Columns.Add("name")
                dtProduto.Columns.Add("brand")
                dtProduto.Columns.Add("description")
                dtProduto.Columns.Add("short_description")
                dtProduto.Columns.Add("manufacturer")
                dtProduto.Columns.Add("manufacturer_code")
                dtProduto.Columns.Add("current_supplier")
                dtProduto.Columns.Add("suppliers")
                dtProduto.Columns.Add("categories")
                dtProduto.Columns.Add("visibility")
                dtProduto.Columns.Add("related_products")
                dtProduto.Columns.Add("sale_start_timestamp")
                dtProduto.Columns.Add("sale_finish_timestamp")
                dtProduto.Columns.Add("status")
                dtProduto.Columns.Add("origem_coleta")

                dtPreco.Columns.Add("price")
                dtPreco.Columns.Item("price").DataType = GetType(Decimal)
                dtPreco.Columns.Add("special_price")
                dtPreco.Columns("special_price").DataType = GetType(Decimal)
                dtPreco.Columns.Add("special_price_from")
                dtPreco.Columns.Add("special_price_to")



                dtDimensao.Columns.Add("weight")
                dtDimensao.Columns.Item("weight").DataType = GetType(Decimal)
                dtDimensao.Columns.Add("weight_unit")
                dtDimensao.Columns.Add("width_centimeter")
                dtDimensao.Columns.Item("width_centimeter").DataType = GetType(Decimal)
                dtDimensao.Columns.Add("length_centimeter")
                dtDimensao.Columns.Item("length_centimeter").DataType = GetType(Decimal)
                dtDimensao.Columns.Add("height_centimeter")
                dtDimensao.Columns.Item("height_centimeter").DataType = GetType(Decimal)
                dtDimensao.Columns.Add("measurement_unit")
                dtDimensao.Columns.Add("measurement_quantity")
                dtDimensao.Columns.Item("measurement_quantity").DataType = GetType(Decimal)


                dtMeta.Columns.Add("meta_title")
                dtMeta.Columns.Add("meta_description")
                dtMeta.Columns.Add("meta_keywords")

                dtEstoque.Columns.Add("manage_stock")
                dtEstoque.Columns.Item("manage_stock").DataType = GetType(Boolean)
                dtEstoque.Columns.Add("quantity")
                dtEstoque.Columns.Item("quantity").DataType = GetType(Decimal)
                dtEstoque.Columns.Add("is_in_stock")
                dtEstoque.Columns.Item("is_in_stock").DataType = GetType(Boolean)


                dtAtributo.Columns.Add("attribute_code")
                dtAtributo.Columns.Add("value")

                If Not strProduto.sEan Is Nothing AndAlso strProduto.sEan <> String.Empty Then
                    If strProduto.sVisibilidade Is Nothing OrElse strProduto.sVisibilidade = String.Empty Then
                        ' The record is a ByVal copy of a structure, so filling in the default
                        ' does not change the caller's value.
                        strProduto.sVisibilidade = "B"
                    End If

                    If Not strProduto.strPromocao.sDtInicio Is Nothing AndAlso strProduto.strPromocao.sDtInicio <> String.Empty Then
                        sDataIni = strProduto.strPromocao.sDtInicio
                    End If

                    If Not strProduto.strPromocao.sDtFinal Is Nothing AndAlso strProduto.strPromocao.sDtFinal <> String.Empty Then
                        sDataFin = strProduto.strPromocao.sDtFinal
                    End If

                    If Not strProduto.sOrigem Is Nothing AndAlso strProduto.sOrigem <> String.Empty Then
                    End If
                    ' COMANDO PARA DADOS DO PRODUTO
                    dtProduto.Rows.Add(strProduto.sTipo.ToString, _
                                               strProduto.sEan.ToString, _
                                               strProduto.sDescricao.ToString, _
                                               strProduto.sMarca.ToString, _
                                               strProduto.sDescricao.ToString, _
                                               strProduto.sDescricao.ToString, _
                                               strProduto.sFabricante.ToString, _
                                               strProduto.sCodFabricante.ToString, _
                                               String.Empty, _
                                               String.Empty, _
                                               String.Empty, _
                                               strProduto.sVisibilidade.ToString, _
                                               String.Empty, _
                                               sDataIni, _
                                               sDataFin, _
                                               "A")

                    ' As in the batch, empty dates still pass. Only Nothing suppresses price_info.
                    If strProduto.strPromocao.dPromo > 0 AndAlso strProduto.strPromocao.sDtInicio IsNot Nothing AndAlso strProduto.strPromocao.sDtFinal IsNot Nothing Then
                        'COMANDO PARA PRECO DO PRODUTO
                        dtPreco.Rows.Add(strProduto.strPromocao.dValor, _
                                               strProduto.strPromocao.dPromo, _
                                               strProduto.strPromocao.sDtInicio.ToString, _
                                               strProduto.strPromocao.sDtFinal.ToString)
                    End If

                    If Not strProduto.strDimensao.sUniTam Is Nothing AndAlso strProduto.strDimensao.sUniTam <> String.Empty Then
                        'COMANDO PARA DIMENSAO DO PRODUTO
                        dtDimensao.Rows.Add(strProduto.strDimensao.dPeso, _
                                                strProduto.strDimensao.sUniPeso.ToString, _
                                                strProduto.strDimensao.dLargura, _
                                                strProduto.strDimensao.dComprimento, _
                                                strProduto.strDimensao.dAltura, _
                                                strProduto.strDimensao.sUniTam.ToString, _
                                                0)
                    End If

                    ' Same stock rule as the batch: is_in_stock is True only for a quantity above
                    ' zero.
                    If strProduto.dEstoque > 0 Then
                        'COMANDO PARA ESTOQUE DO PRODUTO
                        dtEstoque.Rows.Add(False, _
                                           strProduto.dEstoque, _
                                           True)
                    Else
                        'COMANDO PARA ESTOQUE DO PRODUTO
                        dtEstoque.Rows.Add(False, _
                                       strProduto.dEstoque, _
                                       False)
                    End If



                    If Not strProduto.strAtributo.sDscAtributo Is Nothing AndAlso strProduto.strAtributo.sDscAtributo <> String.Empty Then
                        'COMANDO PARA ATRIBUTO DO PRODUTO
                        dtAtributo.Rows.Add(strProduto.strAtributo.sCodAtributo.ToString, _
                                       strProduto.strAtributo.sDscAtributo.ToString)
                    End If

                    sJSONItem = Auxiliares.objAUX.MontaJson(dtProduto.Rows(0), False)
                    ' Removing '[' too leaves a bare open object, which the '}' appended below
                    ' closes.
                    sJSONItem = sJSONItem.Replace("[", "").Replace("]", "").Replace("}", "")
                    sbComando.AppendLine(sJSONItem)

                    If Not strProduto.sLinha Is Nothing AndAlso strProduto.sLinha <> String.Empty Then
                        sbComando.Append(",")
                        sbComando.AppendLine("""categories"": [""" & strProduto.sLinha & """]")
                    End If

                    If dtPreco.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""price_info"":")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtPreco.Rows(0), False)
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtDimensao.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""dimensions"":[")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtDimensao.Rows(0), False) & "]"
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtEstoque.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""inventory"":")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtEstoque.Rows(0), False)
                        sbComando.AppendLine(sJSONItem)
                    End If

                    If dtAtributo.Rows.Count > 0 Then
                        sbComando.Append(",")
                        sbComando.Append("""custom_attributes"":[")
                        sJSONItem = Auxiliares.objAUX.MontaJson(dtAtributo.Rows(0), False) & "]"
                        sbComando.AppendLine(sJSONItem)
                    End If

                    sbComando.Append("}")

                    If sbComando.ToString.Trim <> String.Empty Then
                        ' The request is made only from inside this branch, so the False set at
                        ' the start is the result when sEan is missing.
                        CadastraProduto = ExecutaApi(wTela, String.Empty, "product", sbComando, sbRetorno, strApi, "POST", bLog)
                    End If
                End If
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro CadastraProduto" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Sends sbComando's text to strApi.sUrl &amp; sDscOperacao with the given HTTP method and
    ''' returns TrataRetorno's verdict. It first sets the process-wide TLS protocol from
    ''' configuration. A WebException is retried after 500 ms, and the fourth consecutive failure is
    ''' rethrown and wrapped as 'Erro ExecutaApi'. sbRetorno is ByRef and replaced, so the caller
    ''' sees the last reply. The Finally block writes request and reply whenever bLog is set,
    ''' whether the call succeeded or failed.
    ''' </summary>
    Private Shared Function ExecutaApi(ByVal wTela As IWin32Window, ByVal sData As String, ByVal sDscOperacao As String, ByVal sbComando As StringBuilder, ByRef sbRetorno As StringBuilder, _
                                       ByVal strApi As ClassYandeh.DadosApi, ByVal sMetodo As String, ByVal bLog As Boolean) As Boolean
        Dim wData As Auxiliares.Data = New Auxiliares.Data
        Dim sToken As New String(CType(String.Empty, Char()))
        Dim sTlsConf As New String(CType(String.Empty, Char()))
        Dim iTipoTls As TipoTls
        Dim iTentativa As Integer = 0

        ExecutaApi = False

        ' A fresh builder, so text the caller already held in sbRetorno is not mixed into this
        ' reply.
        sbRetorno = New StringBuilder

        Try
            ' Reads the INTEGRACAO/TLS setting for the current store into sTlsConf.
            Call Almevik.ProPublicas.Configuracao(wTela, "INTEGRACAO", "TLS", sTlsConf, Almevik.ProPublicas.ConfiguracaoEnum.yandeh_Protocolo, String.Empty, Almevik.ProPublicas.sCodLoja, , "R")
            ' A numeric setting is converted to TipoTls by its value, so '3' gives Tls12 and '0'
            ' gives Ssl3. An empty or non-numeric setting selects Tls12.
            If Auxiliares.objAUX.TestNumeroInt(sTlsConf) Then
                iTipoTls = sTlsConf
            Else
                iTipoTls = TipoTls.Tls12
            End If
            ' A number outside 0-3 falls into Case Else and uses Tls. SecurityProtocol applies to
            ' every later connection in the process, not just this one.
            Select Case iTipoTls
                Case TipoTls.Ssl3
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
                Case TipoTls.Tls
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                Case TipoTls.Tls11
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11
                Case TipoTls.Tls12
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Case Else
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
            End Select
            ' An empty method name falls back to POST.
            If sMetodo = String.Empty Then
                sMetodo = "POST"
            End If
            Call Auxiliares.objAUX.AjeitaPath(strApi.sUrl, "/")

' Retry point. iTentativa is not reset here, so it counts attempts across every pass.
tentanovamente:
            Try
                ' Cleared on each attempt so a failed attempt leaves nothing behind in the reply.
                sbRetorno.Clear()
                Using client As New System.Net.WebClient()
                    client.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
                    ' The token is written as given, with no scheme prefix added.
                    client.Headers(System.Net.HttpRequestHeader.Authorization) = strApi.sToken
                    ' Plain concatenation. A base ending in '/' joined with 'customers' gives the
                    ' base followed directly by 'customers'.
                    Dim sUrl As String = strApi.sUrl & sDscOperacao
                    ' UploadString sends the body and returns the response text. An HTTP error
                    ' status or a connection failure surfaces as a WebException, which is caught
                    ' below.
                    sbRetorno.Append(client.UploadString(sUrl, sMetodo, sbComando.ToString))
                End Using

                ' Success is judged from the reply text, not from the HTTP status.
                ExecutaApi = TrataRetorno(sbRetorno, sbComando, strApi.sUrl & sDscOperacao)
            Catch exc As Net.WebException
                iTentativa += 1
                ' Trace: failures raise iTentativa to 1, 2 and 3, each followed by a 500 ms pause.
                ' The fourth failure makes it 4 and is rethrown, so there are at most four
                ' attempts.
                If iTentativa > 3 Then
                    Throw exc
                Else
                    Threading.Thread.Sleep(500)
                    GoTo tentanovamente
                End If
            End Try
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            ' Every other exception, including the final WebException, is rewrapped. Only the
            ' original message is kept; the original object is not attached as InnerException.
            Throw New Exception("Erro ExecutaApi" & vbNewLine & ex.Message)
        Finally
            ' This runs even when the send throws, so failed requests are logged as well. The full
            ' URL is passed as the operation text.
            If bLog Then
                Call GravaLog(sData, sbComando, sbRetorno, strApi.sUrl & sDscOperacao, sMetodo)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Decides success from the reply text alone. A non-empty reply is success unless its
    ''' upper-cased text contains 'OPERAÇÃO NÃO REALIZADA', and an empty reply is failure. When a
    ''' failure reply contains '&lt;html&gt;', it is saved as retorno.html in a fixed subfolder of
    ''' the current directory, replacing the earlier copy, so the page can be inspected.
    ''' </summary>
    Private Shared Function TrataRetorno(ByVal sbRetorno As StringBuilder, ByVal sbComando As StringBuilder, ByVal sUrl As String) As Boolean
        Dim sJson As New String(CType(String.Empty, Char()))
        Dim wData As Auxiliares.Data = New Auxiliares.Data
        Dim stwIntegracaoHtml As IO.StreamWriter = Nothing

        Try
            TrataRetorno = False

            If sbRetorno.ToString <> String.Empty Then
                ' ToUpper lets the marker match in any letter case, e.g. 'Operação não realizada'
                ' as well.
                If sbRetorno.ToString.ToUpper.IndexOf("OPERAÇÃO NÃO REALIZADA") < 0 Then
                    TrataRetorno = True
                Else
                    ' '<html>' is matched case-sensitively, so only a reply containing that exact
                    ' tag is saved.
                    If sbRetorno.ToString.IndexOf("<html>") >= 0 Then
                        If Not IO.Directory.Exists(CurDir() & "\Yandeh\") Then
                            IO.Directory.CreateDirectory(CurDir() & "\Yandeh\")
                        End If

                        ' Deleting first keeps only the most recent failure page on disk.
                        If IO.File.Exists(CurDir() & "\Yandeh\retorno.html") Then
                            IO.File.Delete(CurDir() & "\Yandeh\retorno.html")
                        End If

                        stwIntegracaoHtml = New IO.StreamWriter(New IO.FileStream(CurDir() & "\Yandeh\retorno.html", IO.FileMode.Create))
                        stwIntegracaoHtml.WriteLine(sbRetorno.ToString)

                        stwIntegracaoHtml.Close()
                    End If
                End If
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro TrataRetorno" & vbNewLine & ex.Message)
        Finally
            ' Covers an exception thrown between opening the writer and closing it.
            If stwIntegracaoHtml IsNot Nothing Then
                stwIntegracaoHtml.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Appends one request/reply pair to CurDir()\Integracao\ArqEnvio.&lt;date&gt;, which gives one
    ''' file per date. The date is sData when given, otherwise the company's DTA_FATURAMENTO; both
    ''' are passed through ConvData with 'T'. Each entry is a line 'Envio: (url-method)', the body,
    ''' a blank line, 'Retorno:', the reply, and another blank line.
    ''' </summary>
    Private Shared Sub GravaLog(ByVal sData As String, ByVal sbComando As StringBuilder, ByVal sbRetorno As StringBuilder, ByVal sDscOperacao As String, ByVal sMetodo As String)
        Dim stwIntegracao As IO.StreamWriter = Nothing
        Dim sArquivo As String
        Dim wData As Auxiliares.Data = New Auxiliares.Data

        Try
            'Defino o arquivo que vai ser gravado de acordo com a data de hoje ou se ja tem uma definida na passagem do programa
            If sData = String.Empty Then
                ' With no sData, the billing date from Auxiliares.drEmpresa picks the file, so
                ' customer and product sends are grouped under that date.
                sArquivo = CurDir() & "\Integracao\ArqEnvio." & wData.ConvData(wData.DToS(Auxiliares.drEmpresa("DTA_FATURAMENTO")), "T"c)
            Else
                sArquivo = CurDir() & "\Integracao\ArqEnvio." & wData.ConvData(sData, "T"c)
            End If

            ' The folder is created on first use so the FileStream below can open its file.
            If Not IO.Directory.Exists(CurDir() & "\Integracao") Then
                IO.Directory.CreateDirectory(CurDir() & "\Integracao")
            End If

            ' On the first write for a date, an empty file is created and closed before the append
            ' below reopens it.
            If Not IO.File.Exists(sArquivo) Then
                stwIntegracao = New IO.StreamWriter(New IO.FileStream(sArquivo, IO.FileMode.Create))
                stwIntegracao.Close()
                stwIntegracao.Dispose()
            End If

            ' Append mode keeps earlier entries for the same date and adds this one at the end.
            stwIntegracao = New IO.StreamWriter(New IO.FileStream(sArquivo, IO.FileMode.Append))

            stwIntegracao.WriteLine("Envio: (" & sDscOperacao & "-" & sMetodo & ")")
            stwIntegracao.WriteLine(sbComando.ToString)
            stwIntegracao.WriteLine("")

            stwIntegracao.WriteLine("Retorno:")
            stwIntegracao.WriteLine(sbRetorno.ToString)
            stwIntegracao.WriteLine("")
            stwIntegracao.Close()
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro GravaLog" & vbNewLine & ex.Message)
        Finally
            ' Closes the writer if an exception happened after it was opened.
            If stwIntegracao IsNot Nothing Then
                stwIntegracao.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' POSTs one purchase invoice to 'sellin' as a single object. With a Nothing sNroNota, no
    ''' request is made and the result is False. The header text loses '[', ']' and '}' and gets a
    ''' ',' so the items and payment arrays continue the same object. Each payment is likewise left
    ''' open for its installments array. gross_total is dTotal, while net_total = dTotal − dFrete −
    ''' dSeguro − dOutrasDesp, e.g. 1000 − 50 − 10 − 5 = 935.
    ''' </summary>
    Public Shared Function SellIn(ByVal wTela As IWin32Window, ByVal strSellin As DadosSellin, ByVal strApi As ClassYandeh.DadosApi, ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtSellin As New DataTable, dtItem As New DataTable, dtPagamento As New DataTable
        Dim bLimpaRow As Boolean = False
        Dim sJsonSellin As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))

        Try
            SellIn = False

            ' Column order here is the order of the values in the header Rows.Add below.
            dtSellin.Columns.Add("id")
            dtSellin.Columns.Add("sellin_timestamp")
            dtSellin.Columns.Add("store_taxpayer_id")
            dtSellin.Columns.Add("seller_id")
            dtSellin.Columns.Add("nfe_number")
            dtSellin.Columns.Add("nfe_series_number")
            dtSellin.Columns.Add("nfe_access_key")
            dtSellin.Columns.Add("supplier_taxpayer_id")
            dtSellin.Columns.Add("sales_addition")
            dtSellin.Columns.Item("sales_addition").DataType = GetType(Decimal)
            dtSellin.Columns.Add("sales_discount")
            dtSellin.Columns.Item("sales_discount").DataType = GetType(Decimal)
            dtSellin.Columns.Add("gross_total")
            dtSellin.Columns.Item("gross_total").DataType = GetType(Decimal)
            dtSellin.Columns.Add("net_total")
            dtSellin.Columns.Item("net_total").DataType = GetType(Decimal)
            dtSellin.Columns.Add("cancellation_flag")
            dtSellin.Columns.Add("icms")
            dtSellin.Columns.Item("icms").DataType = GetType(Decimal)
            dtSellin.Columns.Add("ipi")
            dtSellin.Columns.Item("ipi").DataType = GetType(Decimal)
            dtSellin.Columns.Add("freight_price")
            dtSellin.Columns.Item("freight_price").DataType = GetType(Decimal)
            dtSellin.Columns.Add("insurance_price")
            dtSellin.Columns.Item("insurance_price").DataType = GetType(Decimal)
            dtSellin.Columns.Add("other_expenses")
            dtSellin.Columns.Item("other_expenses").DataType = GetType(Decimal)
            dtSellin.Columns.Add("origem_coleta")

            ' ean and code are both filled from sCodProd, and the two totals are computed from
            ' quantity and unit value.
            dtItem.Columns.Add("code")
            dtItem.Columns.Add("ean")
            dtItem.Columns.Add("isbn")
            dtItem.Columns.Add("description")
            dtItem.Columns.Add("quantity")
            dtItem.Columns.Item("quantity").DataType = GetType(Decimal)
            dtItem.Columns.Add("unit_value")
            dtItem.Columns.Item("unit_value").DataType = GetType(Decimal)
            dtItem.Columns.Add("discount")
            dtItem.Columns.Item("discount").DataType = GetType(Decimal)
            dtItem.Columns.Add("addition")
            dtItem.Columns.Item("addition").DataType = GetType(Decimal)
            dtItem.Columns.Add("gross_total")
            dtItem.Columns.Item("gross_total").DataType = GetType(Decimal)
            dtItem.Columns.Add("net_total")
            dtItem.Columns.Item("net_total").DataType = GetType(Decimal)
            dtItem.Columns.Add("measurement_unit")
            dtItem.Columns.Add("icms")
            dtItem.Columns.Item("icms").DataType = GetType(Decimal)
            dtItem.Columns.Add("ipi")
            dtItem.Columns.Item("ipi").DataType = GetType(Decimal)
            dtItem.Columns.Add("pis")
            dtItem.Columns.Item("pis").DataType = GetType(Decimal)
            dtItem.Columns.Add("cofins")
            dtItem.Columns.Item("cofins").DataType = GetType(Decimal)
            dtItem.Columns.Add("icms_st")
            dtItem.Columns.Item("icms_st").DataType = GetType(Decimal)
            dtItem.Columns.Add("fcp_st")
            dtItem.Columns.Item("fcp_st").DataType = GetType(Decimal)


            ' operation_id receives the payment's sCodPagto, the same code used to select its
            ' installments.
            dtPagamento.Columns.Add("method")
            dtPagamento.Columns.Add("condition")
            dtPagamento.Columns.Add("ccflag_id")
            dtPagamento.Columns.Add("operation_id")
            dtPagamento.Columns.Add("nsu")
            dtPagamento.Columns.Add("authorization")
            dtPagamento.Columns.Add("bin")

            ' Only Nothing blocks sending. An empty invoice number still produces a request.
            If Not strSellin.sNroNota Is Nothing Then
                'COMANDO PARA CABEÇALHO DO SELLIN

                If strSellin.sOrigem Is Nothing OrElse strSellin.sOrigem = String.Empty Then
                    ' A Nothing or empty origin is replaced by the fixed default tag.
                    sOrigem = "API|WELSAREL"
                Else
                    sOrigem = strSellin.sOrigem
                End If

                With strSellin
                    dtSellin.Rows.Add(strSellin.sId, strSellin.sDtNota, strSellin.sCnpjLoja, strSellin.sCpfVendedor, strSellin.sNroNota, strSellin.sSerie, _
                                      strSellin.sChave, strSellin.sCnpjFornecedor, strSellin.dAcrescimo, strSellin.dDesconto, strSellin.dTotal, _
                                      strSellin.dTotal - strSellin.dFrete - strSellin.dSeguro - strSellin.dOutrasDesp, _
                                      strSellin.sCanc, strSellin.dIcms, strSellin.dIpi, strSellin.dFrete, strSellin.dSeguro, strSellin.dOutrasDesp, sOrigem)
                End With

                ' The ',' is added before stripping; it stays, because only brackets and braces
                ' are removed.
                sJsonSellin = Auxiliares.objAUX.MontaJson(dtSellin.Rows(0), False) & ","
                sJsonSellin = sJsonSellin.Replace("[", "").Replace("]", "").Replace("}", "")
                sbComando.AppendLine(sJsonSellin)

                ' strItens must be non-Nothing. The items array is written only when it has
                ' entries.
                If strSellin.strItens.Count > 0 Then
                    For i As Integer = 0 To strSellin.strItens.Count - 1
                        With strSellin.strItens(i)
                            ' Discount and addition are sent on their own and do not change the
                            ' totals. For example, 4 × 10 gives 40 for both gross and net even
                            ' with a discount of 2.
                            dtItem.Rows.Add(.sCodProd, .sCodProd, .sIsbn, .sDscProd, .dQtdPed, .dValorItem, .dDesconto, .dAcrescimo, _
                                                            .dQtdPed * .dValorItem, .dQtdPed * .dValorItem, .sUnidade, .dIcms, .dIpi, .dPis, .dCofins, .dicmsst, .dFcp)
                        End With
                    Next
                    sbComando.Append("""items""" & ":       [")
                    For i As Integer = 0 To dtItem.Rows.Count - 1
                        If i > 0 Then
                            ' From the second item on, a comma is written only if 'ean' appears
                            ' anywhere in the text built so far.
                            If sbComando.ToString.IndexOf("ean") >= 0 Then
                                sbComando.Append(",")
                            End If
                        End If
                        sbComando.Append(Auxiliares.objAUX.MontaJson(dtItem.Rows(i), False))
                    Next
                    ' The trailing comma leads into the payment member written next.
                    sbComando.AppendLine("],")
                End If

                ' strPagamento must be non-Nothing, because Count is read without a check.
                If strSellin.strPagamento.Count > 0 Then
                    sbComando.Append("""payment""" & ": [")
                    For i As Integer = 0 To strSellin.strPagamento.Count - 1

                        With strSellin.strPagamento(i)
                            ' dtPagamento keeps every row of this invoice, so Rows(i) is the row
                            ' just added.
                            dtPagamento.Rows.Add(.sMetodo, .sCondicao, .sBandeira, .sCodPagto, .sNsu, .sAutorizacao, .sBin)
                        End With

                        If i > 0 Then
                            sbComando.Append(",")
                        End If

                        sJsonSellin = Auxiliares.objAUX.MontaJson(dtPagamento.Rows(i), False)
                        ' Removing '}' and adding ',' keeps the payment object open for its
                        ' installments array.
                        sJsonSellin = sJsonSellin.Replace("}", "") & ","
                        sbComando.AppendLine(sJsonSellin)

                        sbComando.Append("""installments""" & ":  [")


                        ' bLimpaRow records whether any installment was written for this payment.
                        ' It controls the separating comma and the fallback below.
                        bLimpaRow = False
                        For iParc As Integer = 0 To strSellin.strPagamento(i).strParcela.Count - 1
                            ' Only installments whose sCodPagto equals the payment's own are
                            ' written, so one installment list can be shared by several payments.
                            If strSellin.strPagamento(i).sCodPagto = strSellin.strPagamento(i).strParcela(iParc).sCodPagto Then
                                If bLimpaRow Then
                                    sbComando.Append(",")
                                End If
                                bLimpaRow = True

                                ' The installment is written by hand rather than with MontaJson,
                                ' with the amount's ',' turned into '.'.
                                sbComando.Append("    {" & vbNewLine & _
                                    "      ""installment_number"":" & strSellin.strPagamento(i).strParcela(iParc).iParcela & "," & vbNewLine & _
                                    "      ""amount"":" & strSellin.strPagamento(i).strParcela(iParc).dValor.ToString.Replace(",", ".") & " ," & vbNewLine & _
                                    "      ""payment_term"": " & strSellin.strPagamento(i).strParcela(iParc).iPrazo & vbNewLine & _
                                    "    }")


                            End If
                        Next

                        ' When no installment matched, a placeholder (installment 1, amount 0,
                        ' term 0) is written, so installments is never empty.
                        If Not bLimpaRow Then
                            sbComando.Append("    {" & vbNewLine & _
                                            "      ""installment_number"":1," & vbNewLine & _
                                            "      ""amount"": 0, " & vbNewLine & _
                                            "      ""payment_term"": 0" & vbNewLine & _
                                          "    }")

                        End If

                        ' Closes the installments array; the next line closes the payment object.
                        sbComando.AppendLine("]")

                        sbComando.AppendLine("}")
                    Next
                    sbComando.AppendLine("]")
                End If
                ' Closes the invoice object opened by the stripped header.
                sbComando.AppendLine("}")
            End If

            If sbComando.ToString.Trim <> String.Empty Then
                ' The log date is sDtNota with '-' removed and 'T' turned into a space, so
                ' yyyy-MM-ddTHH:mm becomes yyyyMMdd HH:mm. sDtNota must be non-Nothing here.
                SellIn = ExecutaApi(wTela, strSellin.sDtNota.Replace("-", "").Replace("T", " "), "sellin", sbComando, sbRetorno, strApi, "POST", bLog)
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro SellIn" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Batch variant that POSTs every invoice with a sNroNota and at least one item to 'sellins' as
    ''' one array. The tables are cleared per invoice, so Rows(0) and Rows(iPag) refer to that
    ''' invoice only. bPrimeiraNota puts '[' before the first written invoice, and each later one
    ''' gets a leading comma. With nothing written, the result is True and no request is made.
    ''' </summary>
    Public Shared Function SellIn(ByVal wTela As IWin32Window, ByVal strSellin As List(Of DadosSellin), ByVal strApi As ClassYandeh.DadosApi, ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtSellin As New DataTable, dtItem As New DataTable, dtPagamento As New DataTable
        Dim bLimpaRow As Boolean = False
        Dim bPrimeiraNota As Boolean = True
        Dim sJsonSellin As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))

        Try
            SellIn = False

            dtSellin.Columns.Add("id")
            dtSellin.Columns.Add("sellin_timestamp")
            dtSellin.Columns.Add("store_taxpayer_id")
            dtSellin.Columns.Add("seller_id")
            dtSellin.Columns.Add("nfe_number")
            dtSellin.Columns.Add("nfe_series_number")
            dtSellin.Columns.Add("nfe_access_key")
            dtSellin.Columns.Add("supplier_taxpayer_id")
            dtSellin.Columns.Add("sales_addition")
            dtSellin.Columns.Item("sales_addition").DataType = GetType(Decimal)
            dtSellin.Columns.Add("sales_discount")
            dtSellin.Columns.Item("sales_discount").DataType = GetType(Decimal)
            dtSellin.Columns.Add("gross_total")
            dtSellin.Columns.Item("gross_total").DataType = GetType(Decimal)
            dtSellin.Columns.Add("net_total")
            dtSellin.Columns.Item("net_total").DataType = GetType(Decimal)
            dtSellin.Columns.Add("cancellation_flag")
            dtSellin.Columns.Add("icms")
            dtSellin.Columns.Item("icms").DataType = GetType(Decimal)
            dtSellin.Columns.Add("ipi")
            dtSellin.Columns.Item("ipi").DataType = GetType(Decimal)
            dtSellin.Columns.Add("freight_price")
            dtSellin.Columns.Item("freight_price").DataType = GetType(Decimal)
            dtSellin.Columns.Add("insurance_price")
            dtSellin.Columns.Item("insurance_price").DataType = GetType(Decimal)
            dtSellin.Columns.Add("other_expenses")
            dtSellin.Columns.Item("other_expenses").DataType = GetType(Decimal)
            dtSellin.Columns.Add("origem_coleta")

            dtItem.Columns.Add("code")
            dtItem.Columns.Add("ean")
            dtItem.Columns.Add("isbn")
            dtItem.Columns.Add("description")
            dtItem.Columns.Add("quantity")
            dtItem.Columns.Item("quantity").DataType = GetType(Decimal)
            dtItem.Columns.Add("unit_value")
            dtItem.Columns.Item("unit_value").DataType = GetType(Decimal)
            dtItem.Columns.Add("discount")
            dtItem.Columns.Item("discount").DataType = GetType(Decimal)
            dtItem.Columns.Add("addition")
            dtItem.Columns.Item("addition").DataType = GetType(Decimal)
            dtItem.Columns.Add("gross_total")
            dtItem.Columns.Item("gross_total").DataType = GetType(Decimal)
            dtItem.Columns.Add("net_total")
            dtItem.Columns.Item("net_total").DataType = GetType(Decimal)
            dtItem.Columns.Add("measurement_unit")
            dtItem.Columns.Add("icms")
            dtItem.Columns.Item("icms").DataType = GetType(Decimal)
            dtItem.Columns.Add("ipi")
            dtItem.Columns.Item("ipi").DataType = GetType(Decimal)
            dtItem.Columns.Add("pis")
            dtItem.Columns.Item("pis").DataType = GetType(Decimal)
            dtItem.Columns.Add("cofins")
            dtItem.Columns.Item("cofins").DataType = GetType(Decimal)
            dtItem.Columns.Add("icms_st")
            dtItem.Columns.Item("icms_st").DataType = GetType(Decimal)
            dtItem.Columns.Add("fcp_st")
            dtItem.Columns.Item("fcp_st").DataType = GetType(Decimal)


            dtPagamento.Columns.Add("method")
            dtPagamento.Columns.Add("condition")
            dtPagamento.Columns.Add("ccflag_id")
            dtPagamento.Columns.Add("operation_id")
            dtPagamento.Columns.Add("nsu")
            dtPagamento.Columns.Add("authorization")
            dtPagamento.Columns.Add("bin")


            ' Items and payments are rebuilt per invoice, while sbComando accumulates the whole
            ' batch.
            For i As Integer = 0 To strSellin.Count - 1
                dtSellin.Rows.Clear()
                dtItem.Rows.Clear()
                dtPagamento.Rows.Clear()
                ' An invoice without items is left out, and strItens must be non-Nothing for Count
                ' to be read.
                If Not strSellin(i).sNroNota Is Nothing AndAlso _
                    strSellin(i).strItens.Count > 0 Then
                    'COMANDO PARA CABEÇALHO DO SELLIN
                    With strSellin(i)
                        If .sOrigem Is Nothing OrElse .sOrigem = String.Empty Then
                            sOrigem = "API|WELSAREL"
                        Else
                            sOrigem = .sOrigem
                        End If

                        dtSellin.Rows.Add(.sId, .sDtNota, .sCnpjLoja, .sCpfVendedor, .sNroNota, .sSerie, _
                                              .sChave, .sCnpjFornecedor, .dAcrescimo, .dDesconto, .dTotal, _
                                              .dTotal - .dFrete - .dSeguro - .dOutrasDesp, _
                                              .sCanc, .dIcms, .dIpi, .dFrete, .dSeguro, .dOutrasDesp, sOrigem)
                    End With

                    sJsonSellin = String.Empty
                    ' The flag is cleared only after an invoice is actually written, so skipped
                    ' invoices at the start do not consume the '['.
                    If bPrimeiraNota = True Then
                        sJsonSellin = "["
                    End If
                    bPrimeiraNota = False

                    If sbComando.ToString <> String.Empty Then
                        sbComando.Append(",")
                    End If

                    sJsonSellin += Auxiliares.objAUX.MontaJson(dtSellin.Rows(0), False) & ","
                    ' Only ']' and '}' are removed here, which keeps the '[' that opens the batch.
                    sJsonSellin = sJsonSellin.Replace("]", "").Replace("}", "")
                    sbComando.AppendLine(sJsonSellin)

                    If strSellin(i).strItens.Count > 0 Then

                        For iItem As Integer = 0 To strSellin(i).strItens.Count - 1
                            With strSellin(i).strItens(iItem)
                                dtItem.Rows.Add(.sCodProd, .sCodProd, .sIsbn, .sDscProd, .dQtdPed, .dValorItem, .dDesconto, .dAcrescimo, _
                                                                .dQtdPed * .dValorItem, .dQtdPed * .dValorItem, .sUnidade, .dIcms, .dIpi, .dPis, .dCofins, .dicmsst, .dFcp)
                            End With
                        Next
                        sbComando.Append("""items""" & ":       [")
                        For j As Integer = 0 To dtItem.Rows.Count - 1
                            If j > 0 Then
                                ' The text searched here also contains earlier invoices, so after
                                ' the first invoice the comma test always finds 'ean'.
                                If sbComando.ToString.IndexOf("ean") >= 0 Then
                                    sbComando.Append(",")
                                End If
                            End If
                            sbComando.Append(Auxiliares.objAUX.MontaJson(dtItem.Rows(j), False))
                        Next
                        sbComando.AppendLine("],")
                    End If

                    If strSellin(i).strPagamento.Count > 0 Then
                        sbComando.Append("""payment""" & ": [")
                        For iPag As Integer = 0 To strSellin(i).strPagamento.Count - 1

                            With strSellin(i).strPagamento(iPag)
                                dtPagamento.Rows.Add(.sMetodo, .sCondicao, .sBandeira, .sCodPagto, .sNsu, .sAutorizacao, .sBin)
                            End With

                            If iPag > 0 Then
                                sbComando.Append(",")
                            End If

                            sJsonSellin = Auxiliares.objAUX.MontaJson(dtPagamento.Rows(iPag), False)
                            sJsonSellin = sJsonSellin.Replace("}", "") & ","
                            sbComando.AppendLine(sJsonSellin)

                            sbComando.Append("""installments""" & ":  [")


                            bLimpaRow = False
                            ' Same matching rule as the single invoice: only installments whose
                            ' code equals the payment's code are written.
                            For iParc As Integer = 0 To strSellin(i).strPagamento(iPag).strParcela.Count - 1
                                If strSellin(i).strPagamento(iPag).sCodPagto = strSellin(i).strPagamento(iPag).strParcela(iParc).sCodPagto Then
                                    If bLimpaRow Then
                                        sbComando.Append(",")
                                    End If
                                    bLimpaRow = True

                                    sbComando.Append("    {" & vbNewLine & _
                                        "      ""installment_number"":" & strSellin(i).strPagamento(iPag).strParcela(iParc).iParcela & "," & vbNewLine & _
                                        "      ""amount"":" & strSellin(i).strPagamento(iPag).strParcela(iParc).dValor.ToString.Replace(",", ".") & " ," & vbNewLine & _
                                        "      ""payment_term"": " & strSellin(i).strPagamento(iPag).strParcela(iParc).iPrazo & vbNewLine & _
                                        "    }")


                                End If
                            Next

                            ' When no installment matched, the zero placeholder keeps installments
                            ' non-empty.
                            If Not bLimpaRow Then
                                sbComando.Append("    {" & vbNewLine & _
                                                "      ""installment_number"":1," & vbNewLine & _
                                                "      ""amount"": 0, " & vbNewLine & _
                                                "      ""payment_term"": 0" & vbNewLine & _
                                              "    }")

                            End If

                            sbComando.AppendLine("]")

                            sbComando.AppendLine("}")
                        Next
                        sbComando.AppendLine("]")
                    End If
                    sbComando.AppendLine("}")

                End If
            Next

            If sbComando.ToString.Trim <> String.Empty Then
                sbComando.AppendLine("]")
                ' strSellin(0) is read only when something was written, which needs at least one
                ' entry. Its date names the log file even if that first entry was skipped.
                SellIn = ExecutaApi(wTela, strSellin(0).sDtNota.Replace("-", "").Replace("T", " "), "sellins", sbComando, sbRetorno, strApi, "POST", bLog)
            Else
                SellIn = True
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro SellIns" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' POSTs one sale to 'sellout', shaped like the single sell-in: an open header object, an items
    ''' array, a payment array whose entries each hold an installments array, then '}'. A Nothing
    ''' sNroVda means no request and a True result.
    ''' </summary>
    Public Shared Function SellOut(ByVal wTela As IWin32Window, ByVal strSellout As ClassYandeh.DadosSellOut, ByVal strApi As ClassYandeh.DadosApi, ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtSellout As New DataTable, dtItem As New DataTable, dtPagamento As New DataTable
        Dim bLimpaRow As Boolean = False
        Dim sJsonSellout As New String(CType(String.Empty, Char()))
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))

        Try
            SellOut = False

            ' Column order here is the order of the values in the header Rows.Add below. tipo and
            ' frete are also filled from the record.
            dtSellout.Columns.Add("id")
            dtSellout.Columns.Add("sellout_timestamp")
            dtSellout.Columns.Add("store_taxpayer_id")
            dtSellout.Columns.Add("buyer_taxpayer_id")
            dtSellout.Columns.Add("checkout_id")
            dtSellout.Columns.Add("receipt_number")
            dtSellout.Columns.Add("receipt_series_number")
            dtSellout.Columns.Add("coo")
            dtSellout.Columns.Add("nfe_access_key")
            dtSellout.Columns.Add("device_id")
            dtSellout.Columns.Add("seller_id")
            dtSellout.Columns.Add("sales_addition")
            dtSellout.Columns.Item("sales_addition").DataType = GetType(Decimal)
            dtSellout.Columns.Add("sales_discount")
            dtSellout.Columns.Item("sales_discount").DataType = GetType(Decimal)
            dtSellout.Columns.Add("subtotal")
            dtSellout.Columns.Item("subtotal").DataType = GetType(Decimal)
            dtSellout.Columns.Add("total")
            dtSellout.Columns.Item("total").DataType = GetType(Decimal)
            dtSellout.Columns.Add("cancellation_flag")
            dtSellout.Columns.Add("operation")
            dtSellout.Columns.Add("transaction_type")
            dtSellout.Columns.Add("ipi")
            dtSellout.Columns.Item("ipi").DataType = GetType(Decimal)
            dtSellout.Columns.Add("frete")
            dtSellout.Columns.Item("frete").DataType = GetType(Decimal)
            dtSellout.Columns.Add("tipo")
            dtSellout.Columns.Add("origem_coleta")


            ' Item columns follow the Rows.Add order below, with cfop typed Decimal although the
            ' source is an Int32.
            dtItem.Columns.Add("code")
            dtItem.Columns.Add("sku")
            dtItem.Columns.Add("isbn")
            dtItem.Columns.Add("description")
            dtItem.Columns.Add("quantity")
            dtItem.Columns.Item("quantity").DataType = GetType(Decimal)
            dtItem.Columns.Add("measurement_unit")
            dtItem.Columns.Add("unit_value")
            dtItem.Columns.Item("unit_value").DataType = GetType(Decimal)
            dtItem.Columns.Add("item_discount")
            dtItem.Columns.Item("item_discount").DataType = GetType(Decimal)
            dtItem.Columns.Add("item_addition")
            dtItem.Columns.Item("item_addition").DataType = GetType(Decimal)
            dtItem.Columns.Add("cancellation_flag")
            dtItem.Columns.Add("icms")
            dtItem.Columns.Item("icms").DataType = GetType(Decimal)
            dtItem.Columns.Add("ipi")
            dtItem.Columns.Item("ipi").DataType = GetType(Decimal)
            dtItem.Columns.Add("pis")
            dtItem.Columns.Item("pis").DataType = GetType(Decimal)
            dtItem.Columns.Add("cofins")
            dtItem.Columns.Item("cofins").DataType = GetType(Decimal)
            dtItem.Columns.Add("frete")
            dtItem.Columns.Item("frete").DataType = GetType(Decimal)
            dtItem.Columns.Add("cfop")
            dtItem.Columns.Item("cfop").DataType = GetType(Decimal)
            dtItem.Columns.Add("icms_st")
            dtItem.Columns.Item("icms_st").DataType = GetType(Decimal)
            dtItem.Columns.Add("fcp_st")
            dtItem.Columns.Item("fcp_st").DataType = GetType(Decimal)

            dtPagamento.Columns.Add("method")
            dtPagamento.Columns.Add("condition")
            dtPagamento.Columns.Add("ccflag_id")
            dtPagamento.Columns.Add("operation_id")
            dtPagamento.Columns.Add("nsu")
            dtPagamento.Columns.Add("authorization")
            dtPagamento.Columns.Add("bin")

            'COMANDO PARA CABEÇALHO DO Sellout
            If Not strSellout.sNroVda Is Nothing Then

                ' A Nothing or empty origin is replaced by the fixed default tag.
                If strSellout.sOrigem Is Nothing OrElse strSellout.sOrigem = String.Empty Then
                    sOrigem = "API|WELSAREL"
                Else
                    sOrigem = strSellout.sOrigem
                End If

                With strSellout
                    dtSellout.Rows.Add(strSellout.sId, _
                                                          strSellout.sDtVenda, _
                                                          strSellout.sCnpjLoja, _
                                                          strSellout.sCpfComprador, _
                                                          strSellout.sTerminal, _
                                                          strSellout.sCcf, _
                                                          strSellout.sSerie, _
                                                          strSellout.sCoo, _
                                                          strSellout.sChave, _
                                                          strSellout.sNroDispositivo, _
                                                          strSellout.sCpfVendedor, _
                                                          strSellout.dAcrescimo, _
                                                          strSellout.dDesconto, _
                                                          strSellout.dSubTotal, _
                                                          strSellout.dTotal, _
                                                         strSellout.sCanc, _
                                                         strSellout.sOperacao, _
                                                         strSellout.sTransacao, _
                                                         strSellout.dIpi, _
                                                         strSellout.dFrete, _
                                                         strSellout.sTipo, _
                                                         sOrigem)
                End With

                ' Removing '[', ']' and '}' and adding ',' leaves a bare open object ready for the
                ' items member.
                sJsonSellout = Auxiliares.objAUX.MontaJson(dtSellout.Rows(0), False) & ","
                sJsonSellout = sJsonSellout.Replace("[", "").Replace("]", "").Replace("}", "")
                sbComando.AppendLine(sJsonSellout)

                If strSellout.strItens.Count > 0 Then

                    For i As Integer = 0 To strSellout.strItens.Count - 1
                        With strSellout.strItens(i)
                            ' Items carry quantity, unit value, discount and addition as given. No
                            ' totals are computed, and negative quantities are not filtered in
                            ' this overload.
                            dtItem.Rows.Add(.sCodProd, .sCodProd, .sIsbn, .sDscProd, .dQtdPed, .sUnidade, .dValorItem, .dDesconto, _
                                        .dAcrescimo, .sCanc, .dIcms, .dIpi, .dPis, .dCofins, .dFrete, .iCfop, .dicmsst, .dFcp)
                        End With
                    Next
                    sbComando.Append("""items""" & ":  [")
                    For i As Integer = 0 To dtItem.Rows.Count - 1
                        If i > 0 Then
                            ' The header has no 'code' field, so the comma starts once the first
                            ' item's text is in the builder.
                            If sbComando.ToString.IndexOf("code") >= 0 Then
                                sbComando.Append(",")
                            End If
                        End If
                        sbComando.AppendLine(Auxiliares.objAUX.MontaJson(dtItem.Rows(i), False))
                    Next
                    sbComando.AppendLine("],")
                End If

                If strSellout.strPagamento.Count > 0 Then
                    ' AppendLine only adds line breaks, which are whitespace between JSON tokens.
                    sbComando.AppendLine("""payment""" & ": [")
                    For i As Integer = 0 To strSellout.strPagamento.Count - 1

                        With strSellout.strPagamento(i)
                            dtPagamento.Rows.Add(.sMetodo, .sCondicao, .sBandeira, .sCodPagto, .sNsu, .sAutorizacao, .sBin)
                        End With

                        If i > 0 Then
                            sbComando.AppendLine(",")
                        End If

                        sJSONItem = Auxiliares.objAUX.MontaJson(dtPagamento.Rows(i), False)
                        ' The payment object stays open for its installments array, as in sell-in.
                        sJSONItem = sJSONItem.Replace("}", "") & ","
                        sbComando.AppendLine(sJSONItem)
                        sbComando.AppendLine("""installments""" & ":  [" & vbNewLine)


                        bLimpaRow = False
                        For iParc As Integer = 0 To strSellout.strPagamento(i).strParcela.Count - 1
                            ' Only installments matching the payment's sCodPagto are written.
                            If strSellout.strPagamento(i).sCodPagto = strSellout.strPagamento(i).strParcela(iParc).sCodPagto Then
                                If bLimpaRow Then
                                    sbComando.Append(",")
                                End If
                                bLimpaRow = True

                                sbComando.AppendLine("    {" & vbNewLine & _
                                    "      ""installment_number"":" & strSellout.strPagamento(i).strParcela(iParc).iParcela & "," & vbNewLine & _
                                    "      ""amount"":" & strSellout.strPagamento(i).strParcela(iParc).dValor.ToString.Replace(",", ".") & " ," & vbNewLine & _
                                    "      ""payment_term"": " & strSellout.strPagamento(i).strParcela(iParc).iPrazo & vbNewLine & _
                                      "    }")


                            End If
                        Next

                        ' When no installment matched, a zero placeholder installment is written.
                        If Not bLimpaRow Then
                            sbComando.AppendLine("    {" & vbNewLine & _
                                            "      ""installment_number"":1," & vbNewLine & _
                                            "      ""amount"": 0, " & vbNewLine & _
                                            "      ""payment_term"": 0" & vbNewLine & _
                                          "    }" & vbNewLine)

                        End If

                        sbComando.AppendLine("]" & vbNewLine)

                        sbComando.AppendLine("}")

                    Next

                    sbComando.AppendLine("]")
                End If
                ' Closes the sale object.
                sbComando.AppendLine("}")
            End If

            If sbComando.ToString.Trim <> String.Empty Then
                ' sDtVenda, with '-' removed and 'T' turned into a space, picks the log file. It
                ' must be non-Nothing.
                SellOut = ExecutaApi(wTela, strSellout.sDtVenda.Replace("-", "").Replace("T", " "), "sellout", sbComando, sbRetorno, strApi, "POST", bLog)
            Else
                SellOut = True
            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro SellOut" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Batch variant that POSTs every sale with a sNroVda to 'sellouts' as one array. Item lines
    ''' with a negative dQtdPed are dropped. A sale whose lines are all negative is removed entirely
    ''' by cutting the builder back to the length saved in iTamanho. A sale with an empty item list
    ''' is still sent with its header and payments. With nothing written, the result is True and no
    ''' request is made.
    ''' </summary>
    Public Shared Function SellOut(ByVal wTela As IWin32Window, ByVal strSellout As List(Of DadosSellOut), ByVal strApi As ClassYandeh.DadosApi, ByVal bLog As Boolean) As Boolean

        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim dtSellout As New DataTable, dtItem As New DataTable, dtPagamento As New DataTable
        Dim bLimpaRow As Boolean = False
        Dim sJsonSellout As New String(CType(String.Empty, Char()))
        Dim sJSONItem As New String(CType(String.Empty, Char()))
        Dim sOrigem As New String(CType(String.Empty, Char()))
        Dim iTamanho As Integer = 0

        Try
            SellOut = False

            dtSellout.Columns.Add("id")
            dtSellout.Columns.Add("sellout_timestamp")
            dtSellout.Columns.Add("store_taxpayer_id")
            dtSellout.Columns.Add("buyer_taxpayer_id")
            dtSellout.Columns.Add("checkout_id")
            dtSellout.Columns.Add("receipt_number")
            dtSellout.Columns.Add("receipt_series_number")
            dtSellout.Columns.Add("coo")
            dtSellout.Columns.Add("nfe_access_key")
            dtSellout.Columns.Add("device_id")
            dtSellout.Columns.Add("seller_id")
            dtSellout.Columns.Add("sales_addition")
            dtSellout.Columns.Item("sales_addition").DataType = GetType(Decimal)
            dtSellout.Columns.Add("sales_discount")
            dtSellout.Columns.Item("sales_discount").DataType = GetType(Decimal)
            dtSellout.Columns.Add("subtotal")
            dtSellout.Columns.Item("subtotal").DataType = GetType(Decimal)
            dtSellout.Columns.Add("total")
            dtSellout.Columns.Item("total").DataType = GetType(Decimal)
            dtSellout.Columns.Add("cancellation_flag")
            dtSellout.Columns.Add("operation")
            dtSellout.Columns.Add("transaction_type")
            dtSellout.Columns.Add("ipi")
            dtSellout.Columns.Item("ipi").DataType = GetType(Decimal)
            dtSellout.Columns.Add("frete")
            dtSellout.Columns.Item("frete").DataType = GetType(Decimal)
            dtSellout.Columns.Add("tipo")
            dtSellout.Columns.Add("origem_coleta")

            dtItem.Columns.Add("code")
            dtItem.Columns.Add("sku")
            dtItem.Columns.Add("isbn")
            dtItem.Columns.Add("description")
            dtItem.Columns.Add("quantity")
            dtItem.Columns.Item("quantity").DataType = GetType(Decimal)
            dtItem.Columns.Add("measurement_unit")
            dtItem.Columns.Add("unit_value")
            dtItem.Columns.Item("unit_value").DataType = GetType(Decimal)
            dtItem.Columns.Add("item_discount")
            dtItem.Columns.Item("item_discount").DataType = GetType(Decimal)
            dtItem.Columns.Add("item_addition")
            dtItem.Columns.Item("item_addition").DataType = GetType(Decimal)
            dtItem.Columns.Add("cancellation_flag")
            dtItem.Columns.Add("icms")
            dtItem.Columns.Item("icms").DataType = GetType(Decimal)
            dtItem.Columns.Add("ipi")
            dtItem.Columns.Item("ipi").DataType = GetType(Decimal)
            dtItem.Columns.Add("pis")
            dtItem.Columns.Item("pis").DataType = GetType(Decimal)
            dtItem.Columns.Add("cofins")
            dtItem.Columns.Item("cofins").DataType = GetType(Decimal)
            dtItem.Columns.Add("frete")
            dtItem.Columns.Item("frete").DataType = GetType(Decimal)
            dtItem.Columns.Add("cfop")
            dtItem.Columns.Item("cfop").DataType = GetType(Decimal)
            dtItem.Columns.Add("icms_st")
            dtItem.Columns.Item("icms_st").DataType = GetType(Decimal)
            dtItem.Columns.Add("fcp_st")
            dtItem.Columns.Item("fcp_st").DataType = GetType(Decimal)

            dtPagamento.Columns.Add("method")
            dtPagamento.Columns.Add("condition")
            dtPagamento.Columns.Add("ccflag_id")
            dtPagamento.Columns.Add("operation_id")
            dtPagamento.Columns.Add("nsu")
            dtPagamento.Columns.Add("authorization")
            dtPagamento.Columns.Add("bin")

            ' Tables are cleared per sale so the Rows indexes below refer only to the current
            ' sale.
            For i As Integer = 0 To strSellout.Count - 1
                dtSellout.Rows.Clear()
                dtItem.Rows.Clear()
                dtPagamento.Rows.Clear()
                ' Only a Nothing sale number excludes the sale; an empty one is still sent.
                If Not strSellout(i).sNroVda Is Nothing Then
                    'COMANDO PARA CABEÇALHO DO Sellout
                    With strSellout(i)

                        ' A Nothing or empty origin is replaced by the fixed default tag.
                        If .sOrigem Is Nothing OrElse .sOrigem = String.Empty Then
                            sOrigem = "API|WELSAREL"
                        Else
                            sOrigem = .sOrigem
                        End If
                        dtSellout.Rows.Add(.sId, _
                                                        .sDtVenda, _
                                                        .sCnpjLoja, _
                                                        .sCpfComprador, _
                                                        .sTerminal, _
                                                        .sCcf, _
                                                        .sSerie, _
                                                        .sCoo, _
                                                        .sChave, _
                                                        .sNroDispositivo, _
                                                        .sCpfVendedor, _
                                                        .dAcrescimo, _
                                                        .dDesconto, _
                                                        .dSubTotal, _
                                                        .dTotal, _
                                                       .sCanc, _
                                                       .sOperacao, _
                                                       .sTransacao, _
                                                       .dIpi, _
                                                       .dFrete, _
                                                       .sTipo, _
                                                       sOrigem)
                    End With

                    ' Saved before this sale's '[' or ',' so the rollback below also removes them.
                    iTamanho = sbComando.Length

                    sJsonSellout = String.Empty
                    ' If sale 0 was rolled back, the builder is empty again, so the next written
                    ' sale still receives the '['.
                    If i = 0 OrElse sbComando.ToString = String.Empty Then
                        sJsonSellout = "["
                    End If
                    If sbComando.ToString <> String.Empty Then
                        sbComando.Append(",")
                    End If
                    sJsonSellout += Auxiliares.objAUX.MontaJson(dtSellout.Rows(0), False) & ","
                    sJsonSellout = sJsonSellout.Replace("]", "").Replace("}", "")
                    sbComando.AppendLine(sJsonSellout)

                    If strSellout(i).strItens.Count > 0 Then

                        For j As Integer = 0 To strSellout(i).strItens.Count - 1
                            With strSellout(i).strItens(j)
                                ' A zero quantity is kept; only negative lines are dropped.
                                If .dQtdPed >= 0 Then
                                    dtItem.Rows.Add(.sCodProd, .sCodProd, .sIsbn, .sDscProd, .dQtdPed, .sUnidade, .dValorItem, .dDesconto, _
                                                        .dAcrescimo, .sCanc, .dIcms, .dIpi, .dPis, .dCofins, .dFrete, .iCfop, .dicmsst, .dFcp)
                                End If
                            End With
                        Next
                        If dtItem.Rows.Count = 0 Then
                            ' Example: the builder holds 120 characters, and this sale's comma and
                            ' header raise it to 400. With no line kept, Length = 120 restores the
                            ' earlier text and the loop moves to the next sale.
                            sbComando.Length = iTamanho
                            Continue For
                        End If
                        sbComando.Append("""items""" & ":  [")
                        For j As Integer = 0 To dtItem.Rows.Count - 1
                            If j > 0 Then
                                ' The searched text includes earlier sales, so after the first
                                ' written item the comma is always added.
                                If sbComando.ToString.IndexOf("code") >= 0 Then
                                    sbComando.Append(",")
                                End If
                            End If
                            sbComando.AppendLine(Auxiliares.objAUX.MontaJson(dtItem.Rows(j), False))
                        Next
                        sbComando.AppendLine("],")
                    End If

                    If strSellout(i).strPagamento.Count > 0 Then
                        sbComando.AppendLine("""payment""" & ": [")

                        For iPag As Integer = 0 To strSellout(i).strPagamento.Count - 1

                            With strSellout(i).strPagamento(iPag)
                                dtPagamento.Rows.Add(.sMetodo, .sCondicao, .sBandeira, .sCodPagto, .sNsu, .sAutorizacao, .sBin)
                            End With

                            If iPag > 0 Then
                                sbComando.AppendLine(",")
                            End If

                            sJSONItem = Auxiliares.objAUX.MontaJson(dtPagamento.Rows(iPag), False)
                            ' Removing '}' and adding ',' leaves the payment open for
                            ' installments, as in the single sale.
                            sJSONItem = sJSONItem.Replace("}", "") & ","
                            sbComando.AppendLine(sJSONItem)
                            sbComando.AppendLine("""installments""" & ":  [" & vbNewLine)


                            bLimpaRow = False
                            For iParc As Integer = 0 To strSellout(i).strPagamento(iPag).strParcela.Count - 1
                                ' Only installments matching the payment's code are written; when
                                ' none match, the zero placeholder below is used.
                                If strSellout(i).strPagamento(iPag).sCodPagto = strSellout(i).strPagamento(iPag).strParcela(iParc).sCodPagto Then
                                    If bLimpaRow Then
                                        sbComando.Append(",")
                                    End If
                                    bLimpaRow = True

                                    sbComando.AppendLine("    {" & vbNewLine & _
                                        "      ""installment_number"":" & strSellout(i).strPagamento(iPag).strParcela(iParc).iParcela & "," & vbNewLine & _
                                        "      ""amount"":" & strSellout(i).strPagamento(iPag).strParcela(iParc).dValor.ToString.Replace(",", ".") & " ," & vbNewLine & _
                                        "      ""payment_term"": " & strSellout(i).strPagamento(iPag).strParcela(iParc).iPrazo & vbNewLine & _
                                          "    }")


                                End If
                            Next

                            If Not bLimpaRow Then
                                sbComando.AppendLine("    {" & vbNewLine & _
                                                "      ""installment_number"":1," & vbNewLine & _
                                                "      ""amount"": 0, " & vbNewLine & _
                                                "      ""payment_term"": 0" & vbNewLine & _
                                              "    }" & vbNewLine)

                            End If

                            sbComando.AppendLine("]" & vbNewLine)

                            sbComando.AppendLine("}")

                        Next

                        sbComando.AppendLine("]")
                    End If
                    sbComando.AppendLine("}")
                End If
            Next
            ' A batch whose sales were all skipped or rolled back leaves the builder empty, which
            ' counts as success.
            If sbComando.ToString.Trim <> String.Empty Then
                sbComando.AppendLine("]")
                ' strSellout(0) is read only when something was written, and its sDtVenda names
                ' the log file even if that sale was skipped.
                SellOut = ExecutaApi(wTela, strSellout(0).sDtVenda.Replace("-", "").Replace("T", " "), "sellouts", sbComando, sbRetorno, strApi, "POST", bLog)

            Else
                SellOut = True
            End If

        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro SellOuts" & vbNewLine & ex.Message)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Requests an access key for sCnpj by POSTing a client registration to 'CLIENTS' with '*' as
    ''' the allowed IP and domain, and returns the key through sToken. The reply goes through
    ''' Auxiliares.objAUX.DesmontaJson, and the key is the text between the first '&lt;authkey&gt;'
    ''' and '&lt;/authkey&gt;'. sToken is emptied on entry, so a failed call leaves it empty.
    ''' </summary>
    Public Shared Function Token(ByVal wTela As IWin32Window, ByVal sCnpj As String, ByVal strApi As DadosApi, ByVal bLog As Boolean, ByRef sToken As String) As Boolean
        Dim sbComando As New StringBuilder, sbRetorno As New StringBuilder
        Dim sJson As New String(CType(String.Empty, Char()))
        Dim dt As New DataTable
        Dim stwRetornoXml As IO.StreamWriter = Nothing

        Try
            Token = False
            sToken = String.Empty
            Dim sArqToken As String = CurDir() & "\Integracao\token.xml"

            ' sCnpj is inserted unchanged as the name value.
            sJson = "{" & vbNewLine & _
                        """name""" & ":" & """" & sCnpj & """," & vbNewLine & _
                        """allowedIPs""" & ":" & "[""" & "*" & """]," & vbNewLine & _
                        """allowedDomains""" & ":" & "[""" & "*" & """]" & vbNewLine & _
                    "}"

            sbComando.Append(sJson)

            If sbComando.ToString.Trim <> String.Empty Then
                ' This call passes False for logging, so the reply that carries the key is never
                ' written to the log file.
                Token = ExecutaApi(wTela, String.Empty, "CLIENTS", sbComando, sbRetorno, strApi, "POST", False)
            End If

            If Token Then
                sJson = Auxiliares.objAUX.DesmontaJson(sbRetorno, String.Empty)


                If sJson <> String.Empty Then
                    If sJson.IndexOf("<authkey>") >= 0 Then
                        ' Adding 9 skips the nine characters of '<authkey>'. For
                        ' '<authkey>abc</authkey>' at index 0, the start is 9, the end is 12 and
                        ' the key is 'abc'.
                        Dim iPosStart As Integer = sJson.IndexOf("<authkey>") + 9
                        Dim iPosEnd As Integer = sJson.IndexOf("</authkey>")

                        ' A missing closing tag gives -1 for iPosEnd, so nothing is extracted.
                        If iPosStart >= 0 AndAlso iPosEnd > 0 Then
                            sToken = sJson.Substring(iPosStart, iPosEnd - iPosStart)
                        End If
                    End If

                    ' In this branch, success requires a non-empty extracted key.
                    Token = Not sToken = String.Empty
                End If

            End If
        Catch exc As System.Threading.ThreadAbortException
            'esta excessão ocorre quando a thread é abortada, ou seja, com o fechamento do programa devido ao término do processo de importação
            Throw exc
        Catch ex As Exception
            Throw New Exception("Erro Token" & vbNewLine & ex.Message)
        Finally
            If stwRetornoXml IsNot Nothing Then
                stwRetornoXml.Close()
            End If

        End Try
    End Function

    ''' <summary>The protocol that the INTEGRACAO/TLS setting picks by number for the product API's calls.</summary>
    Private Enum TipoTls
        ''' <summary>
        ''' The implicit values 0 to 3 in declaration order are what the numeric setting matches: 0
        ''' Ssl3, 1 Tls, 2 Tls11, 3 Tls12.
        ''' </summary>
        Ssl3
        Tls
        Tls11
        Tls12
    End Enum

End Class
