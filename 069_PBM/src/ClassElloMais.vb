' Builds JSON requests for a sale-authorisation web API, sends them over HTTP and turns the
' line-based replies into DataSets. Venda drives the sequence: a customer lookup, then starting,
' authorising, closing and confirming the sale, with each step sent through Comunica only when the
' previous one succeeded and returned at least one table. When the sale is flagged for
' cancellation, a single cancel request is sent instead. IniciaVda builds the access object for
' every stage, and AutorizaVda adds a product array to it. Comunica posts the text,
' VerificaRetorno parses the reply into tables and TrataRetorno decides success. The authorisation
' number read from the start reply is written back into the caller's sale and reused by every
' later stage.
Imports System.Text
Imports System.Net

Public Class ClassElloMais
#Region "Declarações"
    ''' <summary>
    ''' Connection settings: sUrl is the base address that each operation name is appended to, and
    ''' sToken is sent as the "api-token" header on every request.
    ''' </summary>
    Public Structure DadosApi
        Dim sUrl As String
        Dim sToken As String
    End Structure
    ''' <summary>
    ''' Selects which set of columns IniciaVda builds. The numeric value also appears in its error
    ''' message, so a failure while building the close request reads "IniciaVda - (2)".
    ''' </summary>
    Public Enum DadosAcesso
        IniciaVda = 0
        AutorizaVda = 1
        FechaVenda = 2
        ConfirmaVda = 3
        CancelaVda = 4
    End Enum
    ''' <summary>
    ''' Everything Venda needs for one sale. sCanc equal to "C" or "D" sends only the cancel
    ''' request; any other value, including Nothing, runs the full sale sequence.
    ''' </summary>
    Public Structure DadosVenda
        Dim sCanc As String
        Dim strAcesso As AcessoVda
        Dim strProduto As List(Of Produto)
        Dim strCliente As Cliente
    End Structure
    ''' <summary>
    ''' sNome is sent under the key "chave" and sTipo under "tipo". sTipo must convert to Int32 or
    ''' BuscaCliente throws.
    ''' </summary>
    Public Structure Cliente
        Dim sNome As String
        Dim sTipo As String
    End Structure
    ''' <summary>
    ''' One product line, mapped positionally onto the decimal columns built in AutorizaVda.
    ''' </summary>
    Public Structure Produto
        Dim sEan As String
        Dim sDscProd As String
        Dim dQtdPed As Decimal
        Dim dVlrBruto As Decimal
        Dim dPerDesc As Decimal
        Dim dVlrDesc As Decimal
        Dim dVlrLiquido As Decimal
    End Structure
    ''' <summary>
    ''' Access data shared by all stages. sDtVda goes out as "data_hora_local" with its spaces
    ''' removed, sNroVda as "documento" and sTipoDoc as "tipo_documento". sAutorizacao and sTipoDoc
    ''' must convert to Int32 in the stages that include them.
    ''' </summary>
    Public Structure AcessoVda
        Dim sUsuario As String
        Dim sCpf As String
        Dim sCartao As String
        Dim sCpfOperador As String
        Dim sDtVda As String
        Dim sAutorizacao As String
        Dim sTerminal As String
        Dim sNroVda As String
        Dim sTipoDoc As String
    End Structure
    ''' <summary>
    ''' One parsed reply field: the table it belongs to, its zero-based row, its name and its raw
    ''' text value.
    ''' </summary>
    Public Structure Ret
        Dim sCampo As String
        Dim sValor As String
        Dim sTabela As String
        Dim iLinha As Integer
    End Structure
#End Region


#Region "Funções da classe"
    ''' <summary>
    ''' Builds a one-row DataTable whose columns match the requested stage and serialises that row
    ''' with MontaJson. Rows.Add is positional, so the argument order must match the column order of
    ''' each case. The "acesso" value is itself a small JSON object built by concatenation around
    ''' sUsuario.
    ''' </summary>
    Public Shared Function IniciaVda(ByVal strAcesso As AcessoVda, iDados As DadosAcesso) As String
        Dim dtDados As New DataTable
        Dim sbDados As New StringBuilder
        Try
            IniciaVda = String.Empty

            Select Case iDados
                Case DadosAcesso.IniciaVda
                    dtDados.Columns.Add("acesso")
                    dtDados.Columns.Add("cpf")
                    dtDados.Columns.Add("cartao")
                    dtDados.Columns.Add("cpf_operador")
                    dtDados.Columns.Add("data_hora_local")

                    ' Only the start request omits the authorisation, so this is the one stage
                    ' that can run before the API has issued one.
                    dtDados.Rows.Add("{""usuario"":""" & strAcesso.sUsuario & """}",
                                     strAcesso.sCpf,
                                     strAcesso.sCartao,
                                     strAcesso.sCpfOperador,
                                     strAcesso.sDtVda.Replace(" ", ""))

                Case DadosAcesso.AutorizaVda, DadosAcesso.FechaVenda
                    dtDados.Columns.Add("acesso")
                    dtDados.Columns.Add("cpf")
                    dtDados.Columns.Add("cartao")
                    dtDados.Columns.Add("cpf_operador")
                    dtDados.Columns.Add("data_hora_local")
                    dtDados.Columns.Add("autorizacao")
                    ' Typing the column as Int32 makes Rows.Add convert sAutorizacao; an empty or
                    ' non-numeric value throws here and surfaces as "IniciaVda - (1)" or "(2)".
                    dtDados.Columns("autorizacao").DataType = GetType(System.Int32)

                    dtDados.Rows.Add("{""usuario"":""" & strAcesso.sUsuario & """}",
                                     strAcesso.sCpf,
                                     strAcesso.sCartao,
                                     strAcesso.sCpfOperador,
                                     strAcesso.sDtVda.Replace(" ", ""),
                                     strAcesso.sAutorizacao)

                Case DadosAcesso.ConfirmaVda
                    dtDados.Columns.Add("acesso")
                    dtDados.Columns.Add("cpf")
                    dtDados.Columns.Add("cartao")
                    dtDados.Columns.Add("cpf_operador")
                    dtDados.Columns.Add("data_hora_local")
                    dtDados.Columns.Add("autorizacao")
                    dtDados.Columns("autorizacao").DataType = GetType(System.Int32)
                    dtDados.Columns.Add("terminal")
                    dtDados.Columns.Add("documento")
                    dtDados.Columns.Add("tipo_documento")
                    dtDados.Columns("tipo_documento").DataType = GetType(System.Int32)

                    dtDados.Rows.Add("{""usuario"": """ & strAcesso.sUsuario & """}",
                                     strAcesso.sCpf,
                                     strAcesso.sCartao,
                                     strAcesso.sCpfOperador,
                                     strAcesso.sDtVda.Replace(" ", ""),
                                     strAcesso.sAutorizacao,
                                     strAcesso.sTerminal,
                                     strAcesso.sNroVda,
                                     strAcesso.sTipoDoc)

                Case DadosAcesso.CancelaVda
                    dtDados.Columns.Add("acesso")
                    dtDados.Columns.Add("cpf_operador")
                    ' The column is added as "Autorizacao" and then found as "autorizacao";
                    ' DataColumnCollection lookups ignore case, so both refer to the same column.
                    dtDados.Columns.Add("Autorizacao")
                    dtDados.Columns("autorizacao").DataType = GetType(System.Int32)
                    dtDados.Columns.Add("data_hora_local")

                    dtDados.Rows.Add("{""usuario"":""" & strAcesso.sUsuario & """}",
                                     strAcesso.sCpfOperador,
                                     strAcesso.sAutorizacao,
                                     strAcesso.sDtVda.Replace(" ", ""))

            End Select

            ' For an iDados value outside the enum no columns or rows are created, so Rows(0)
            ' throws and the exception is rewrapped below.
            IniciaVda = Auxiliares.Publicas.objAUX.MontaJson(dtDados.Rows(0), True)
        Catch ex As Exception
            Throw New Exception("IniciaVda - (" & CInt(iDados) & ")" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds the authorise request by taking the access JSON for the AutorizaVda stage and adding
    ''' a "produtos" array serialised from one table row per product. The product list must not be
    ''' Nothing, or Count throws.
    ''' </summary>
    Private Shared Function AutorizaVda(strVda As DadosVenda) As String
        Dim sbVenda As New StringBuilder
        Dim dtDados As New DataTable

        Try
            dtDados.Columns.Add("ean")
            dtDados.Columns.Add("codigo_interno")
            dtDados.Columns.Add("descricao")
            dtDados.Columns.Add("quantidade")
            dtDados.Columns("quantidade").DataType = GetType(System.Decimal)
            dtDados.Columns.Add("preco_bruto")
            dtDados.Columns("preco_bruto").DataType = GetType(System.Decimal)
            dtDados.Columns.Add("perc_desconto")
            dtDados.Columns("perc_desconto").DataType = GetType(System.Decimal)
            dtDados.Columns.Add("valor_desconto")
            dtDados.Columns("valor_desconto").DataType = GetType(System.Decimal)
            dtDados.Columns.Add("preco_liquido")
            dtDados.Columns("preco_liquido").DataType = GetType(System.Decimal)

            For i = 0 To strVda.strProduto.Count - 1
                With strVda.strProduto(i)
                    ' The EAN fills both "ean" and "codigo_interno". The decimal values are stored
                    ' in Decimal-typed columns.
                    dtDados.Rows.Add(.sEan,
                                     .sEan,
                                     .sDscProd,
                                     .dQtdPed,
                                     .dVlrBruto,
                                     .dPerDesc,
                                     .dVlrDesc,
                                     .dVlrLiquido)

                End With
            Next

            ' The last "}" of the access JSON is removed so the object stays open for the "produtos"
            ' array, and a comma separates them. The "]" and "}" appended below close it again.
            Dim sAcesso As String = ClassElloMais.IniciaVda(strVda.strAcesso, ClassElloMais.DadosAcesso.AutorizaVda).ToString
            ' If the access JSON contained no "}", LastIndexOf would return -1 and Substring would
            ' throw.
            sbVenda.Append(sAcesso.Substring(0, sAcesso.LastIndexOf("}")) & ",")
            sbVenda.AppendLine("""produtos"": [")
            sbVenda.AppendLine(Auxiliares.Publicas.objAUX.MontaJson(dtDados, String.Empty, True).ToString)
            sbVenda.Append("]")
            sbVenda.Append("}")

            AutorizaVda = sbVenda.ToString()
        Catch ex As Exception
            Throw New Exception("AutorizaVda" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Serialises a single row with "chave" and "tipo" for the customer lookup that Venda sends
    ''' before starting a sale.
    ''' </summary>
    Public Shared Function BuscaCliente(strCliente As Cliente) As String
        Dim sbData As New StringBuilder
        Dim dtDados As New DataTable
        Try
            dtDados.Columns.Add("chave")
            dtDados.Columns.Add("tipo")
            dtDados.Columns("tipo").DataType = GetType(System.Int32)

            dtDados.Rows.Add(strCliente.sNome, strCliente.sTipo)

            BuscaCliente = Auxiliares.Publicas.objAUX.MontaJson(dtDados.Rows(0), True)
        Catch ex As Exception
            Throw New Exception("BuscaCliente" & vbNewLine & ex.Message)
        End Try
    End Function
    Private Shared Function CancelaProd() As String
        Dim dtDados As New DataTable
        Try
            CancelaProd = String.Empty

            dtDados.Columns.Add("")


        Catch ex As Exception
            Throw New Exception("CancelaProd" & vbNewLine & ex.Message)
        End Try
    End Function
    Private Shared Function CancelaVda() As String
        Dim dtDados As New DataTable
        Try
            CancelaVda = String.Empty
            dtDados.Columns.Add("")


        Catch ex As Exception
            Throw New Exception("CancelaVda" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends one request and reports whether the reply counts as success. An empty sMetodo becomes
    ''' POST, and the target is sUrl followed by the operation name, so the base URL must end where
    ''' the name can be appended. dsRet is replaced with the parsed reply even when the result is
    ''' False.
    ''' </summary>
    Public Shared Function Comunica(ByVal strAPi As DadosApi, sDscOperacao As String, sbDados As StringBuilder, sMetodo As String, ByRef dsRet As DataSet) As Boolean
        Dim httpReq As New WebClient
        Dim objAux As New Auxiliares.Data
        Dim sbRetorno As New StringBuilder
        Try

            If sMetodo = String.Empty Then
                sMetodo = "POST"
            End If
            httpReq.Headers.Add("Accept", "application/json")
            httpReq.Headers.Add("Content-Type", "application/json; charset=utf-8")
            httpReq.Headers.Add("api-token", strAPi.sToken)
            Auxiliares.Publicas.objAUX.AjeitaPath(strAPi.sUrl, "/")

            ' WebClient.UploadString throws on an HTTP error status. In that case sbRetorno is
            ' still empty when the catch block logs it, and dsRet keeps the caller's DataSet.
            sbRetorno.Append(httpReq.UploadString(strAPi.sUrl & sDscOperacao, sMetodo, sbDados.ToString))
            dsRet = New DataSet
            dsRet = VerificaRetorno(sbRetorno)
            Comunica = TrataRetorno(sbRetorno, sbDados, strAPi.sUrl & sDscOperacao)

        Catch ex As Exception
            ' Records the URL, the reply text, the request body and the error message through
            ' Registra_Ocor, using the company's billing date, then rethrows with the "Comunica"
            ' prefix.
            Call Conexao.Util.Registra_Ocor("ElloMais (" & strAPi.sUrl & sDscOperacao & ") :  " & sbRetorno.ToString() & vbNewLine & sbDados.ToString() & ex.Message, objAux.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), "S", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sCodLoja, "VALNEVIK", Nothing)
            Throw New Exception("Comunica" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Success means the reply contains "SUCESSO" in any letter case. An HTML reply is written to
    ''' retorno.html in a subfolder of the current directory, replacing any earlier copy. Any other
    ''' non-empty reply is logged with the request that caused it. An empty reply returns False
    ''' without logging.
    ''' </summary>
    Private Shared Function TrataRetorno(sbRetorno As StringBuilder, sbComando As StringBuilder, sUrl As String) As Boolean
        Dim sIdTrans As String = New String(String.Empty)
        Dim objAux As New Auxiliares.Data, objFile As IO.StreamWriter = Nothing
        Try
            TrataRetorno = False

            If Not sbRetorno.ToString() = String.Empty Then
                If sbRetorno.ToString().ToUpper().IndexOf("SUCESSO") >= 0 Then
                    TrataRetorno = True
                ElseIf sbRetorno.ToString().IndexOf("<html>") >= 0 Then
                    If Not IO.Directory.Exists(CurDir() & "\ElloMais\") Then
                        IO.Directory.CreateDirectory(CurDir() & "\ElloMais\")
                    End If

                    If (IO.File.Exists(CurDir() & "\ElloMais\retorno.html")) Then
                        IO.File.Delete(CurDir() & "\ElloMais\retorno.html")
                    End If

                    objFile = New IO.StreamWriter(New IO.FileStream(CurDir() & "\ElloMais\retorno.html", IO.FileMode.Create))
                    objFile.WriteLine(sbRetorno.ToString)
                    objFile.Close()
                Else
                    Call Conexao.Util.Registra_Ocor("ElloMais (" & sUrl & "): " & sbRetorno.ToString() & vbNewLine & sbComando.ToString, objAux.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), "S", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sCodLoja, "VALNEVIK", Nothing)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro TrataRetorno" & vbNewLine & ex.Message)
        Finally
            If objFile IsNot Nothing Then objFile.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Runs a sale or a cancellation against the API and returns the result of the last request
    ''' sent. strVenda is ByRef because the authorisation number from the start reply is stored into
    ''' it. Later stages and the caller depend on that value.
    ''' </summary>
    Public Shared Function Venda(strApi As DadosApi, ByRef strVenda As DadosVenda) As Boolean
        Dim sbComando As New StringBuilder
        Dim dsRetorno As New DataSet
        Dim bRetorno As Boolean
        Try

            Venda = False
            If strVenda.sCanc <> "C" AndAlso strVenda.sCanc <> "D" Then
                sbComando.AppendLine(ClassElloMais.BuscaCliente(strVenda.strCliente))
                If Not sbComando.ToString.Trim = String.Empty Then
                    ' A failed customer lookup leaves Venda False, and nothing further is sent.
                    bRetorno = ClassElloMais.Comunica(strApi, "consultar_clientes", sbComando, String.Empty, dsRetorno)
                Else
                    bRetorno = False
                End If

                If bRetorno = True Then
                    ' sbComando and dsRetorno are reused for every stage, so the builder is
                    ' cleared each time and the DataSet always holds the latest reply.
                    sbComando.Clear()
                    sbComando.AppendLine(ClassElloMais.IniciaVda(strVenda.strAcesso, ClassElloMais.DadosAcesso.IniciaVda))

                    If Not sbComando.ToString.Trim = String.Empty Then
                        Venda = ClassElloMais.Comunica(strApi, "iniciar_venda", sbComando, String.Empty, dsRetorno)
                        If Venda AndAlso dsRetorno.Tables.Count > 0 Then
                            ' VerificaRetorno names the first table "Raiz"; DataSet and column
                            ' lookups ignore case, so "RAIZ" and "AUTORIZACAO" still match. The
                            ' parsed value keeps the space that follows the colon, which Trim
                            ' removes so the Int32 columns in the later stages can convert it.
                            strVenda.strAcesso.sAutorizacao = dsRetorno.Tables("RAIZ").Rows(0).Item("AUTORIZACAO").ToString.Trim
                            sbComando.Clear()
                            sbComando.AppendLine(ClassElloMais.AutorizaVda(strVenda))
                            Venda = ClassElloMais.Comunica(strApi, "autorizar_venda", sbComando, String.Empty, dsRetorno)
                            If Venda AndAlso dsRetorno.Tables.Count > 0 Then
                                'FechaVenda
                                sbComando.Clear()
                                sbComando.AppendLine(ClassElloMais.IniciaVda(strVenda.strAcesso, ClassElloMais.DadosAcesso.FechaVenda))
                                Venda = ClassElloMais.Comunica(strApi, "fechar_venda", sbComando, String.Empty, dsRetorno)

                                'ConfirmaVenda
                                If Venda AndAlso dsRetorno.Tables.Count > 0 Then
                                    sbComando.Clear()
                                    sbComando.AppendLine(ClassElloMais.IniciaVda(strVenda.strAcesso, ClassElloMais.DadosAcesso.ConfirmaVda))
                                    Venda = ClassElloMais.Comunica(strApi, "confirmar_venda", sbComando, String.Empty, dsRetorno)

                                    If Venda AndAlso dsRetorno.Tables.Count > 0 Then
                                        'Venda Finalizada
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'Cancela a venda
                sbComando.AppendLine(ClassElloMais.IniciaVda(strVenda.strAcesso, ClassElloMais.DadosAcesso.CancelaVda))
                If Not sbComando.ToString.Trim = String.Empty Then
                    Venda = ClassElloMais.Comunica(strApi, "cancelar_venda", sbComando, String.Empty, dsRetorno)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Venda" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Parses the reply line by line instead of using a JSON parser. The first line containing "{"
    ''' opens table "Raiz". Each later "{" line opens a table named by the text before its first
    ''' `":`, or adds a row when that name already exists. Lines with `":` become fields of the
    ''' current table and row.
    ''' </summary>
    Private Shared Function VerificaRetorno(sbRetorno As StringBuilder) As DataSet
        Dim sTexto As String = New [String]("".ToCharArray())
        Dim sTabela As String = New [String]("".ToCharArray())
        Dim iQtdLinha As Integer
        Dim lstDados As New List(Of Ret)
        Dim structRetorno As New Ret
        Try
            VerificaRetorno = New DataSet

            For i = 0 To Auxiliares.Publicas.objSTR.Occurs(sbRetorno.ToString(), vbNewLine) - 1
                sTexto = Auxiliares.Publicas.objSTR.RetString(sbRetorno.ToString(), vbNewLine, i + 1)
                If sTexto.IndexOf("{") >= 0 Then
                    If VerificaRetorno.Tables.Count = 0 Then
                        sTabela = "Raiz"
                    Else
                        ' For a line such as "produtos": {, the text up to `":` with quotes
                        ' removed gives the table name "produtos".
                        sTabela = sTexto.Substring(0, sTexto.IndexOf("""" & ":")).Replace("""", "")
                    End If
                    If Not VerificaRetorno.Tables.IndexOf(sTabela) >= 0 Then
                        VerificaRetorno.Tables.Add(sTabela)
                        iQtdLinha = 1
                    Else
                        iQtdLinha += 1
                    End If

                ElseIf sTexto.IndexOf("""" & ":") >= 0 Then
                    structRetorno.sTabela = sTabela
                    structRetorno.iLinha = iQtdLinha - 1

                    ' For the line "autorizacao": 123, the name is "autorizacao" and the value
                    ' starts two characters after the quote, giving " 123," and then " 123" once
                    ' the trailing comma is removed. Quotes around string values are kept.
                    structRetorno.sCampo = sTexto.Substring(0, sTexto.IndexOf("""" & ":")).Replace("""", "")
                    structRetorno.sValor = sTexto.Substring(sTexto.IndexOf("""" & ":") + 2, sTexto.Length - (sTexto.IndexOf("""" & ":") + 2))
                    If structRetorno.sValor.Substring(structRetorno.sValor.Length - 1, 1) = "," Then
                        structRetorno.sValor = structRetorno.sValor.Substring(0, structRetorno.sValor.Length - 1)
                    End If
                    lstDados.Add(structRetorno)
                End If

            Next

            ' Second pass: rows are appended on demand, and each field name becomes a string
            ' column the first time it appears. A field seen before any "{" line has an empty
            ' table name, and the table lookup then fails inside this loop.
            For i = 0 To lstDados.Count - 1
                If VerificaRetorno.Tables.Item(lstDados(i).sTabela).Rows.Count <= lstDados(i).iLinha Then
                    VerificaRetorno.Tables.Item(lstDados(i).sTabela).Rows.Add()
                End If
                If Not VerificaRetorno.Tables.Item(lstDados(i).sTabela).Columns.Contains(lstDados(i).sCampo) Then
                    VerificaRetorno.Tables.Item(lstDados(i).sTabela).Columns.Add(lstDados(i).sCampo)
                End If
                VerificaRetorno.Tables.Item(lstDados(i).sTabela).Rows(lstDados(i).iLinha).Item(lstDados(i).sCampo) = lstDados(i).sValor
            Next

        Catch ex As Exception
            Throw New Exception("VerificaRetorno" & vbNewLine & ex.Message)
        End Try
    End Function
#End Region


End Class
