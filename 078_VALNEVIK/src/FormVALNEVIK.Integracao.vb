' Sends one kind of data per call to an external API through the ClassYandeh calls: clients,
' purchase invoices, stock, products or sales. The branch is chosen by the configured integration
' type and the iOpeInt argument. Clients, purchases and products are queried from the database for
' the sDtaIni to sDtaFinal range, while stock and sales arrive already loaded in the strvda list.
' Each branch maps rows into ClassYandeh structures and sends them in batches sized by the Envio
' setting. Resume keys and completion timestamps are kept in valnevik.ini, so a run that stops
' part way can carry on from the last batch it sent.
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Data.DataTableExtensions
Imports Almevik
Imports Almevik.ProPublicas
Imports ImpressoraFiscal
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.Gerador
Imports Integracao
Imports Conexao.GeradorSql
Imports ClassEstrutura


Partial Public Class FormVALNEVIK
    Inherits Form

    ''' <summary>
    ''' strvda is read only by the Estoque and Venda branches, and the date strings only by the
    ''' Cliente, Compra and Produto queries. Every Exit Function below returns the function's
    ''' default value, False, rather than iRet, because the function-name variable is never
    ''' assigned. The Finally block still runs on those early exits. A normal exit returns iRet,
    ''' which each branch sets from its last send or sets to True when there was nothing to send.
    ''' </summary>
    Private Function EnviaIntegracao(iOpeInt As OpeIntegracao, strvda As List(Of Dados), sDtaIni As String, sDtaFinal As String) As Boolean
        Dim iRet As Boolean
        ' One DadosSellin instance is declared here and refilled for every note in the Compra
        ' loop. Only its item and payment lists are replaced with new lists on each pass.
        Dim strdadInt As New ClassYandeh.DadosSellin
        Dim strDadosIntegra As New List(Of ClassYandeh.DadosSellin)

        ' strDadosVda plays the same role for sales: one instance refilled per sale, with fresh
        ' item and payment lists each time.
        Dim strDadosVda As New ClassYandeh.DadosSellOut
        Dim strSellOut As New List(Of ClassYandeh.DadosSellOut)

        Dim strDadosApi As New ClassYandeh.DadosApi
        Dim strItensIt As New ClassYandeh.Itens
        Dim strItensVda As New ClassYandeh.Itens
        Dim strPagtoIt As New ClassYandeh.Pagamento
        Dim strPagtoVda As New ClassYandeh.Pagamento
        Dim strParcelaIt As New ClassYandeh.Parcela

        ' The integration type stays Nothing until the TIPO setting is read and converted further
        ' down.
        Dim sTipoInt As TipoIntegracao = Nothing
        Dim sTpApi As String = New String(CType("", Char()))
        Dim sCodCliant As String = New String(CType("", Char()))
        Dim sPatch As String = New String(CType("", Char()))
        Dim sCodProdant As String = New String(CType("", Char()))
        Dim sTrace As String = New String(CType("", Char()))
        Dim sIntervalo As String = New String(CType("", Char()))
        ' Holds the sale resume key in the form "sale number, a space, then the sale date-time",
        ' matching the EnvVenda entry in the INI file.
        Dim sEnvVda As String = New String(CType("", Char()))
        Dim sVenda As String = New String(CType("", Char()))
        Dim sEnvio As String = New String(CType("", Char()))
        ' The allowed unit codes, each followed by a semicolon. A candidate code is looked up
        ' together with its own trailing semicolon, so "KG" matches the entry "KG;".
        Dim sUnidVda As String = New String(CType("", Char()))
        ' Names the section now being processed (CLIENTE, COMPRA, ESTOQUE, PRODUTO or VENDA), so
        ' the wrapped exception at the end can say where the failure happened.
        Dim sTitstant As String = New String(CType("", Char()))
        Dim sSerieTerm As String = New String(CType("", Char()))
        Dim sNota As String = New String(CType("", Char()))

        ' dtEstoqueFim receives the client query and dtEstoqueGeral the product query in this
        ' method.
        Dim dtEstoqueFim As New DataTable
        Dim dtEstoqueGeral As New DataTable

        Dim dtTerminal As New DataTable
        Dim dtUsuario As New DataTable
        Dim dtPagamento As New DataTable
        Dim dtSerieECF As New DataTable

        ' The Cliente, Compra and Produto branches hand cmdIntegra.Connection to VerDadosInicial,
        ' while the Venda branch assigns _oComando.Connection before its lookups.
        Dim cmdIntegra As New GenericCommand
        Dim oServer As Server = Nothing
        Dim dtItens() As DataRow = Nothing
        ' For purchases this DataSet holds two tables from one command: the notes in Tables(0) and
        ' their items in Tables(1).
        Dim dsVda As New DataSet

        Dim strCliente As New ClassYandeh.Cliente
        Dim lstCliente As New List(Of ClassYandeh.Cliente)
        Dim strProduto As New ClassYandeh.Produto
        Dim lstProduto As New List(Of ClassYandeh.Produto)
        Dim strEstoque As New ClassYandeh.Estoque

        Try


            iRet = False
            ' The path is built from the current directory at call time, so every resume key and
            ' timestamp written in this run goes to valnevik.ini in that folder.
            sPatch = CurDir() & "\valnevik.ini"
            sUnidVda = "BL;CX;KG;LT;MT;PC;UN;"
            ' sIntervalo is preset to 3 before the RW call, while sEnvio starts empty. Intervalo
            ' is the pause in seconds after a full client or product batch. Envio is the row-index
            ' step that triggers each batch send.
            sIntervalo = "3"
            objINI.VarIni("Integracao", "Intervalo", sIntervalo, sPatch, "RW")
            objINI.VarIni("Integracao", "Envio", sEnvio, sPatch, "RW")

            ' Values that fail TestNumeroInt fall back to a 3-second pause and a batch step of
            ' 100. The step feeds every Mod test below, so a stored 0 would make those tests
            ' throw, and the outer Catch would wrap that error.
            If Not objAUX.TestNumeroInt(sIntervalo) Then sIntervalo = "3"
            If Not objAUX.TestNumeroInt(sEnvio) Then sEnvio = "100"

            GravaInfo("Iniciando integração", False)

            ' The store's tax number loses its dots and slashes for the API header data. Dashes
            ' are kept here, unlike the sale-level copy built in the Venda branch.
            strDadosApi.sCnpj = drEmpresa.Item("NRO_CNPJ").ToString.Replace(".", "").Replace("/", "")

            ' Four module settings are read for the current store. TIPO goes into sTpApi, while
            ' TOKEN and ENDERECO are written straight into strDadosApi, which every ClassYandeh
            ' call receives.
            ProPublicas.Configuracao(Me, "INTEGRACAO", "TIPO", sTpApi, 7, String.Empty, ProPublicas.sCodLoja, TipoConexao.ModuloAtu, "R")
            ProPublicas.Configuracao(Me, "INTEGRACAO", "TOKEN", strDadosApi.sToken, 7, String.Empty, ProPublicas.sCodLoja, TipoConexao.ModuloAtu, "R")
            ProPublicas.Configuracao(Me, "INTEGRACAO", "ENDERECO", strDadosApi.sUrl, 7, String.Empty, ProPublicas.sCodLoja, TipoConexao.ModuloAtu, "R")
            ProPublicas.Configuracao(Me, "INTEGRACAO", "TRACE", sTrace, 7, String.Empty, ProPublicas.sCodLoja, TipoConexao.ModuloAtu, "R")
            ' An empty TRACE setting means "N". After upper-casing, only "S" turns tracing on,
            ' because each send passes the Boolean sTrace = "S".
            If sTrace = String.Empty Then sTrace = "N"

            sTrace = sTrace.ToUpper

            ' With no TIPO configured nothing is sent and iRet stays False.
            If sTpApi.Trim <> String.Empty Then
                ' Converting the setting text to the enumeration needs the enum's numeric value.
                ' Non-numeric text makes the conversion throw, and the outer Catch wraps that as
                ' an EnviaIntegracao error.
                sTipoInt = CType(sTpApi, TipoIntegracao)
                Select Case sTipoInt
                    ' Only IntegraFarma has a branch. Any other configured type falls through with
                    ' iRet still False.
                    Case TipoIntegracao.IntegraFarma

                        Select Case iOpeInt
                            Case OpeIntegracao.Cliente
                                sTitstant = "CLIENTE"
                                ' VerDadosInicial must succeed before querying. When it returns
                                ' False the whole client section is skipped and iRet stays False.
                                If VerDadosInicial(Me, oServer, cmdIntegra.Connection, True, False, ProPublicas.sCodLoja, True, False, False, TipoConexao.ModuloAtu, False) Then
                                    GravaInfo("Verificando Cliente " & sDtaIni, False)
                                    cmdIntegra.CommandText = ClassCommand.Cliente(sDtaIni, sDtaFinal)
                                    ' A failed read or an empty result is not treated as an error:
                                    ' the Else at the end of this If sets iRet to True.
                                    If _adoSql.GenericReadSql(dtEstoqueFim, cmdIntegra, "Cliente", Nothing, False) AndAlso dtEstoqueFim.Rows.Count > 0 Then
                                        sCodCliant = String.Empty
                                        ' Reads the client code saved after the last successful
                                        ' batch. While that code is non-empty, rows are skipped
                                        ' until one with the same COD_CLIENTE appears. That client
                                        ' is sent again and processing carries on from there.
                                        objINI.VarIni("Integracao", "Cliente", sCodCliant, sPatch, "R")
                                        For i As Integer = 0 To dtEstoqueFim.Rows.Count - 1

                                            strCliente = New ClassYandeh.Cliente
                                            ' Once a row passes, the key is cleared near the
                                            ' bottom of the iteration, so every later row passes
                                            ' this test too. With no saved key, every row passes
                                            ' from the start.
                                            If sCodCliant = String.Empty OrElse sCodCliant = dtEstoqueFim.Rows(i).Item("COD_CLIENTE").ToString.Trim Then
                                                sCodCliant = dtEstoqueFim.Rows(i).Item("COD_CLIENTE").ToString.Trim

                                                Dim drDados As DataRow
                                                drDados = dtEstoqueFim.Rows(i)

                                                strCliente.strAtributo = Nothing
                                                strCliente.strContao = Nothing
                                                strCliente.strEndereco = Nothing
                                                strCliente.strLimite = Nothing
                                                strCliente.strPagamento = Nothing

                                                ' A blank or non-numeric document becomes eleven
                                                ' zeros. Otherwise dots and spaces are removed
                                                ' before the length is normalised below.
                                                If drDados("CNPJ_CPF").ToString.Trim = String.Empty OrElse Not objAUX.TestNumero(drDados("CNPJ_CPF").ToString.Trim) Then
                                                    strCliente.sCpf = "00000000000"
                                                Else
                                                    strCliente.sCpf = drDados("CNPJ_CPF").ToString.Trim.Replace(".", "").Replace(" ", "").Trim
                                                End If
                                                ' Lengths under 11 are left-padded with zeros to 11,
                                                ' lengths 12 and 13 are padded to 14, longer values
                                                ' are cut to their first 14 characters, and exactly
                                                ' 11 or 14 stay as they are. For example,
                                                ' "123456789" becomes "00123456789", and a
                                                ' 12-character value gains two leading zeros.
                                                If strCliente.sCpf.Length < 11 Then
                                                    strCliente.sCpf = objSTR.PadL(strCliente.sCpf, 11, "0"c)
                                                ElseIf strCliente.sCpf.Length > 11 AndAlso strCliente.sCpf.Length < 14 Then
                                                    strCliente.sCpf = objSTR.PadL(strCliente.sCpf, 14, "0"c)
                                                ElseIf strCliente.sCpf.Length > 14 Then
                                                    strCliente.sCpf = strCliente.sCpf.Substring(0, 14)
                                                End If

                                                ' A database null date is sent as an empty string.
                                                ' Non-null dates go through _oData.DToS.
                                                If drDados("DTA_NASCIMENTO") IsNot DBNull.Value Then
                                                    strCliente.sDataNasc = _oData.DToS(drDados("DTA_NASCIMENTO"))
                                                Else
                                                    strCliente.sDataNasc = String.Empty
                                                End If

                                                If drDados("DTA_VENCIMENTO") IsNot DBNull.Value Then
                                                    strCliente.sDataVenc = _oData.DToS(drDados("DTA_VENCIMENTO"))
                                                Else
                                                    strCliente.sDataVenc = String.Empty
                                                End If

                                                ' Free-text fields are cleaned the same way
                                                ' throughout this section. Backslashes are doubled,
                                                ' and double quotes, asterisks and CR+LF pairs are
                                                ' removed, so the text carries none of those
                                                ' characters into the payload.
                                                strCliente.sFantasia = drDados("NOME_FANTASIA").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")

                                                ' Clients are sent with no supplier value.
                                                strCliente.sFornecedor = String.Empty

                                                strCliente.sGrupo = drDados("DSC_GRUPO").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")

                                                strCliente.sInscricao = drDados("INSC_ESTADUAL").ToString.Trim
                                                ' The client's name reuses NOME_FANTASIA, the same
                                                ' column used for the trade name and the contact
                                                ' name.
                                                strCliente.sNome = drDados("NOME_FANTASIA").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")

                                                ' Only "M" maps to "male". Any other value,
                                                ' including an empty one, is sent as "female".
                                                If drDados("FLAG_SEXO").ToString.Trim = "M" Then
                                                    strCliente.sSexo = "male"
                                                Else
                                                    strCliente.sSexo = "female"
                                                End If

                                                strCliente.sStatus = drDados("STATUS_CLIENTE").ToString.Trim
                                                ' The client type follows the normalised document
                                                ' length. Eleven characters or fewer, including the
                                                ' all-zero default, gives "person", and the
                                                ' 14-character form gives "company".
                                                If strCliente.sCpf.ToString.Trim.Length <= 11 Then
                                                    strCliente.sTipo = "person"
                                                Else
                                                    strCliente.sTipo = "company"
                                                End If

                                                ' The credit limit is copied as stored. dMcc is
                                                ' always sent as zero.
                                                strCliente.dLimite = drDados("VLR_LIMITE_CREDITO")
                                                strCliente.dMcc = 0

                                                ' Only the last nine characters of the mobile number
                                                ' are kept. For example, "12345678901" becomes
                                                ' "345678901", and values of nine characters or
                                                ' fewer pass through unchanged.
                                                If drDados("NRO_CELULAR").ToString.Trim.Length <= 9 Then
                                                    strCliente.strContao.sCelular = drDados("NRO_CELULAR").ToString.Trim
                                                Else
                                                    strCliente.strContao.sCelular = drDados("NRO_CELULAR").ToString.Trim.Substring(drDados("NRO_CELULAR").ToString.Trim.Length - 9, 9)
                                                End If
                                                ' A two-character area code is kept as is. A longer
                                                ' one keeps its last two characters, so "011"
                                                ' becomes "11". Anything shorter becomes empty.
                                                If drDados("NRO_DDD").ToString.Trim.Length = 2 Then
                                                    strCliente.strContao.sDDD = drDados("NRO_DDD").ToString.Trim
                                                ElseIf drDados("NRO_DDD").ToString.Trim.Length > 2 Then
                                                    strCliente.strContao.sDDD = drDados("NRO_DDD").ToString.Trim.Substring(drDados("NRO_DDD").ToString.Trim.Length - 2, 2)
                                                Else
                                                    strCliente.strContao.sDDD = String.Empty
                                                End If
                                                ' The mobile area code is always the same as the
                                                ' landline area code.
                                                strCliente.strContao.sDDDcel = strCliente.strContao.sDDD
                                                ' NOME_CONTATO is used as the e-mail only when it
                                                ' contains "@" and no ";", with its spaces removed.
                                                ' Otherwise the e-mail is empty.
                                                If drDados("NOME_CONTATO").ToString.Trim.IndexOf("@") >= 0 AndAlso drDados("NOME_CONTATO").ToString.Trim.IndexOf(";") < 0 Then
                                                    strCliente.strContao.sEmail = drDados("NOME_CONTATO").ToString.Trim.Replace(" ", "")
                                                Else
                                                    strCliente.strContao.sEmail = String.Empty
                                                End If
                                                strCliente.strContao.sFlgWhats = False
                                                ' The landline number follows the same rule as the
                                                ' mobile number: its last nine characters are kept.
                                                If drDados("NRO_FONE").ToString.Trim.Length <= 9 Then
                                                    strCliente.strContao.sFone = drDados("NRO_FONE").ToString.Trim
                                                Else
                                                    strCliente.strContao.sFone = drDados("NRO_FONE").ToString.Trim.Substring(drDados("NRO_FONE").ToString.Trim.Length - 9, 9)
                                                End If
                                                strCliente.strContao.sNome = drDados("NOME_FANTASIA").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")
                                                ' Every client's contact is sent as the default
                                                ' contact with no extension and the fixed type
                                                ' "general".
                                                strCliente.strContao.sPadrao = True
                                                strCliente.strContao.sRamal = String.Empty
                                                strCliente.strContao.sTipo = "general"
                                                ' The limit block is filled only for a positive
                                                ' credit limit, with the balance always sent as
                                                ' zero. Otherwise it keeps the values left by the
                                                ' reset above.
                                                If drDados("VLR_LIMITE_CREDITO") > 0 Then
                                                    strCliente.strLimite.bLimite = True
                                                    strCliente.strLimite.dCredito = drDados("VLR_LIMITE_CREDITO")
                                                    strCliente.strLimite.dSaldo = 0
                                                End If

                                                ' Every address is sent as the default billing
                                                ' address with country "BRA".
                                                strCliente.strEndereco.bPadrao = True
                                                strCliente.strEndereco.sBairro = drDados("BAIRRO").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")
                                                strCliente.strEndereco.sCep = drDados("NRO_CEP").ToString.Trim
                                                strCliente.strEndereco.sCidade = drDados("MUNICIPIO").ToString.Trim
                                                strCliente.strEndereco.sComplemento = drDados("COMPLEMENTO").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")
                                                strCliente.strEndereco.sEndereco = drDados("NOME_LOGRADOURO").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")
                                                strCliente.strEndereco.sNumero = drDados("NRO_IMOVEL").ToString.Trim
                                                strCliente.strEndereco.sPais = "BRA"
                                                strCliente.strEndereco.sTipo = "billing"
                                                strCliente.strEndereco.sUf = drDados("UF").ToString.Trim
                                                ' A non-empty group description also becomes the
                                                ' client's attribute, pairing COD_GRUPO with the
                                                ' cleaned description.
                                                If drDados("DSC_GRUPO").ToString.Trim <> String.Empty Then
                                                    strCliente.strAtributo.sCodAtributo = drDados("COD_GRUPO").ToString.Trim
                                                    strCliente.strAtributo.sDscAtributo = drDados("DSC_GRUPO").ToString.Trim _
                                                                                                    .Replace("\", "\\") _
                                                                                                    .Replace(Chr(34), "") _
                                                                                                    .Replace("*", "") _
                                                                                                    .Replace(Chr(13) + Chr(10), "")
                                                End If
                                                drDados = Nothing

                                                lstCliente.Add(strCliente)

                                                ' A batch is sent whenever the row index is a
                                                ' positive multiple of Envio. With Envio 100, the
                                                ' first send happens at i = 100 and carries rows 0
                                                ' to 100, which is 101 clients, and later sends
                                                ' carry 100 each. Because this test sits inside the
                                                ' row filter, a boundary that falls on a skipped row
                                                ' sends nothing at that row.
                                                If i > 0 AndAlso i Mod Convert.ToInt32(sEnvio) = 0 AndAlso lstCliente.Count > 0 Then
                                                    ' On failure the run stops after logging the client
                                                    ' at row i. The resume key is not updated, so the
                                                    ' next run starts again from the previously saved
                                                    ' client.
                                                    If Not ClassYandeh.CadastraCliente(Me, strDadosApi, lstCliente, sTrace = "S") Then
                                                        If dtEstoqueFim.Rows.Count > 0 Then
                                                            GravaMsg("Não Foi Possivel Cadastrar Cliente " & dtEstoqueFim.Rows(i).Item("NOME_FANTASIA").ToString.Trim, False, True)
                                                        Else
                                                            GravaMsg("Não Foi Possivel Cadastrar Cliente ", False, True)
                                                        End If
                                                        Exit Function
                                                    End If
                                                    GravaInfo("Cliente (integração ) " & CType(i + 1, String), False)
                                                    ' The saved key is the code of row i, the last
                                                    ' client in the batch just sent. The next run skips
                                                    ' ahead to that client and sends it again.
                                                    objINI.VarIni("Integracao", "Cliente", sCodCliant, sPatch, "W")
                                                    sCodCliant = String.Empty
                                                    lstCliente.Clear()
                                                    ' The pause is converted from seconds to
                                                    ' milliseconds, so the default of 3 sleeps for 3000
                                                    ' ms between batches.
                                                    Thread.Sleep(Convert.ToInt32(sIntervalo) * 1000)
                                                Else
                                                    ' Rows that are not batch boundaries clear the key,
                                                    ' so the filter above passes every following row.
                                                    GravaInfo("Cliente (integração ) " & CType(i + 1, String), False)
                                                    sCodCliant = String.Empty
                                                End If
                                            End If
                                        Next
                                        ' Sends whatever remains after the loop. This is the only
                                        ' place in the client branch where iRet becomes True when
                                        ' rows were returned.
                                        If lstCliente.Count > 0 Then
                                            If Not ClassYandeh.CadastraCliente(Me, strDadosApi, lstCliente, sTrace = "S") Then
                                                GravaMsg("Não Foi Possivel Cadastrar Cliente", False, True)
                                                Exit Function
                                            End If
                                            GravaInfo("Cliente (integração )", False)
                                            objINI.VarIni("Integracao", "Cliente", sCodCliant, sPatch, "W")
                                            sCodCliant = String.Empty
                                            iRet = True
                                        End If
                                        ' sCodCliant can still be non-empty only when the saved
                                        ' key never matched any row. In every other case the run
                                        ' is complete: CadCliente gets the current timestamp and
                                        ' the Cliente resume key is deleted.
                                        If sCodCliant = String.Empty Then
                                            objINI.VarIni("Integracao", "CadCliente", _oData.DToST(Date.Now, False), sPatch, "W")
                                            objINI.DelChave("Integracao", "Cliente", sPatch)
                                        End If
                                    Else
                                        iRet = True
                                    End If

                                    GravaInfo("Cliente Finalizado" & sDtaIni, False)
                                End If
                            Case OpeIntegracao.Compra
                                sTitstant = "COMPRA"
                                If VerDadosInicial(Me, oServer, cmdIntegra.Connection, True, False, ProPublicas.sCodLoja, True, False, False, TipoConexao.ModuloAtu, False) Then
                                    GravaInfo("Verificando Compras " & sDtaIni, False)
                                    ' The command returns notes and their items as two result
                                    ' sets. The Select further down reads the items from the
                                    ' second table.
                                    cmdIntegra.CommandText = ClassCommand.SelectNota(ProPublicas.sCodLoja, sDtaIni, sDtaFinal)

                                    ' A failed read or an empty note table sets iRet to True at
                                    ' the Else, and no Compra timestamp is written.
                                    If _adoSql.GenericReadSql(dsVda, cmdIntegra, "Nota", Nothing, False) AndAlso dsVda.Tables(0).Rows.Count > 0 Then
                                        For xNota As Integer = 0 To dsVda.Tables(0).Rows.Count - 1
                                            GravaInfo("Compra Integracao " & CType(xNota + 1, String), False)
                                            ' Because strdadInt is reused for every note, its item
                                            ' and payment lists are replaced here so that one
                                            ' note's entries do not build up on the next.
                                            strdadInt.strPagamento = New List(Of ClassYandeh.Pagamento)
                                            strdadInt.strItens = New List(Of ClassYandeh.Itens)
                                            ' sBin, sId and sNroNota all start from NRO_NOTA.
                                            ' sNroNota is reduced to digits a few lines below.
                                            strdadInt.sBin = dsVda.Tables(0).Rows(xNota).Item("NRO_NOTA").ToString
                                            strdadInt.sCanc = "N"
                                            strdadInt.sChave = dsVda.Tables(0).Rows(xNota).Item("KEY_VALIDACAO").ToString
                                            ' An empty supplier document becomes "0", which the
                                            ' padding below turns into "00000000000". Otherwise
                                            ' dots, slashes and dashes are removed, and the same
                                            ' 11/14-character padding and cut as for clients is
                                            ' applied.
                                            If dsVda.Tables(0).Rows(xNota).Item("CNPJCPF").ToString = String.Empty Then
                                                strdadInt.sCnpjFornecedor = "0"
                                            Else
                                                strdadInt.sCnpjFornecedor = dsVda.Tables(0).Rows(xNota).Item("CNPJCPF").ToString.Trim.Replace(".", "").Replace("/", "").Replace("-", "")
                                            End If
                                            If strdadInt.sCnpjFornecedor.Length < 11 Then
                                                strdadInt.sCnpjFornecedor = objSTR.PadL(strdadInt.sCnpjFornecedor, 11, "0"c)
                                            ElseIf strdadInt.sCnpjFornecedor.Length > 11 AndAlso strdadInt.sCnpjFornecedor.Length < 14 Then
                                                strdadInt.sCnpjFornecedor = objSTR.PadL(strdadInt.sCnpjFornecedor, 14, "0"c)
                                            ElseIf strdadInt.sCnpjFornecedor.Length > 14 Then
                                                strdadInt.sCnpjFornecedor = strdadInt.sCnpjFornecedor.Substring(0, 14)
                                            End If

                                            ' The store document from the note row loses dots and
                                            ' spaces only.
                                            strdadInt.sCnpjLoja = dsVda.Tables(0).Rows(xNota).Item("NRO_CNPJ").replace(".", "").Replace(" ", "").ToString.Trim
                                            strdadInt.sCpfVendedor = String.Empty
                                            ' The note's date and time go through _oData helpers
                                            ' and are joined with a "T" between the date part and
                                            ' the time part.
                                            strdadInt.sDtNota = _oData.SToM(_oData.DToS(dsVda.Tables(0).Rows(xNota).Item("DTA_HRA_NOTA"))) & "T" & _oData.DToHS(dsVda.Tables(0).Rows(xNota).Item("DTA_HRA_NOTA"))
                                            strdadInt.sId = dsVda.Tables(0).Rows(xNota).Item("NRO_NOTA").ToString
                                            strdadInt.sNroNota = dsVda.Tables(0).Rows(xNota).Item("NRO_NOTA").ToString
                                            ' Keeps only the characters TestNumeroInt accepts, one
                                            ' at a time. For example, "NF-12A3" becomes "123". A
                                            ' note number with none of those characters is sent as
                                            ' "1".
                                            sNota = String.Empty
                                            For xCar As Integer = 0 To strdadInt.sNroNota.Length - 1
                                                If objAUX.TestNumeroInt(strdadInt.sNroNota.Substring(xCar, 1)) Then
                                                    sNota = sNota & strdadInt.sNroNota.Substring(xCar, 1)
                                                End If
                                            Next
                                            If sNota = String.Empty Then
                                                sNota = "1"
                                            End If
                                            strdadInt.sNroNota = sNota
                                            strdadInt.sSerie = dsVda.Tables(0).Rows(xNota).Item("NRO_SERIE").ToString

                                            ' Header totals are copied as stored. dImposto is
                                            ' always sent as zero.
                                            strdadInt.dAcrescimo = dsVda.Tables(0).Rows(xNota).Item("VLR_DESPESAS")
                                            strdadInt.dDesconto = dsVda.Tables(0).Rows(xNota).Item("VLR_DESCONTO")
                                            strdadInt.dFrete = dsVda.Tables(0).Rows(xNota).Item("VLR_FRETE")
                                            strdadInt.dIcms = dsVda.Tables(0).Rows(xNota).Item("VLR_ICMS")
                                            strdadInt.dImposto = 0
                                            strdadInt.dIpi = dsVda.Tables(0).Rows(xNota).Item("VLR_IPI")
                                            strdadInt.dOutrasDesp = dsVda.Tables(0).Rows(xNota).Item("VLR_OUTROS")
                                            strdadInt.dTotal = dsVda.Tables(0).Rows(xNota).Item("VLR_NOTA")

                                            ' Items are matched to their note by number, store and
                                            ' date. The date test compares DTA_MOVIMENTACAO with
                                            ' the text that ToString produces from DTA_HRA_NOTA,
                                            ' so items are found only when both render the same
                                            ' way.
                                            dtItens = dsVda.Tables(1).Select("NRO_MOVIMENTACAO = '" & dsVda.Tables(0).Rows(xNota).Item("NRO_NOTA").ToString & "' AND COD_LOJA = '" & ProPublicas.sCodLoja & "' AND DTA_MOVIMENTACAO = '" & dsVda.Tables(0).Rows(xNota).Item("DTA_HRA_NOTA").ToString & "'")

                                            For xPro As Integer = 0 To dtItens.Length - 1
                                                strItensIt = New ClassYandeh.Itens

                                                ' The item status is passed through unchanged as the
                                                ' cancel flag.
                                                strItensIt.sCanc = dtItens(xPro).Item("STS_ITEM").ToString
                                                ' A blank or non-integer CFOP is sent as 0.
                                                If dtItens(xPro).Item("NRO_CFOP").ToString <> String.Empty AndAlso objAUX.TestNumeroInt(dtItens(xPro).Item("NRO_CFOP").ToString) Then
                                                    strItensIt.iCfop = Convert.ToInt32(dtItens(xPro).Item("NRO_CFOP").ToString)
                                                Else
                                                    strItensIt.iCfop = 0
                                                End If

                                                strItensIt.sCodProd = dtItens(xPro).Item("COD_PRODUTO").ToString.Trim
                                                ' The description falls back from DSC_PRODUTO to
                                                ' DSC_TECNICO and finally to the literal "BRANCO",
                                                ' with TiraCaracter applied to whichever column is
                                                ' used.
                                                If dtItens(xPro).Item("DSC_PRODUTO") IsNot DBNull.Value AndAlso dtItens(xPro).Item("DSC_PRODUTO").ToString.Trim <> String.Empty Then
                                                    strItensIt.sDscProd = objAUX.TiraCaracter(dtItens(xPro).Item("DSC_PRODUTO").ToString).Trim

                                                ElseIf dtItens(xPro).Item("DSC_TECNICO") IsNot DBNull.Value AndAlso dtItens(xPro).Item("DSC_TECNICO").ToString.Trim <> String.Empty Then
                                                    strItensIt.sDscProd = objAUX.TiraCaracter(dtItens(xPro).Item("DSC_TECNICO").ToString).Trim
                                                Else
                                                    strItensIt.sDscProd = "BRANCO"
                                                End If
                                                strItensIt.sIsbn = String.Empty

                                                ' The unit is resolved in this order: COD_UNIDADE if
                                                ' it is in the allowed list; then the first two
                                                ' characters of DSC_UNIDADE if they are in the list;
                                                ' then full names such as CAIXA to CX; otherwise
                                                ' "UN". For example, "CAIXA" gives "CA", which is
                                                ' not listed, so the name match yields "CX".
                                                If dtItens(xPro).Item("COD_UNIDADE").ToString <> String.Empty AndAlso sUnidVda.IndexOf(dtItens(xPro).Item("COD_UNIDADE").ToString & ";") >= 0 Then
                                                    strItensIt.sUnidade = dtItens(xPro).Item("COD_UNIDADE").ToString
                                                ElseIf dtItens(xPro).Item("DSC_UNIDADE").ToString <> String.Empty AndAlso sUnidVda.IndexOf(dtItens(xPro).Item("DSC_UNIDADE").ToString.Trim.Substring(0, 2) & ";") >= 0 Then
                                                    strItensIt.sUnidade = dtItens(xPro).Item("DSC_UNIDADE").ToString.Trim.Substring(0, 2)
                                                ElseIf dtItens(xPro).Item("DSC_UNIDADE").ToString <> String.Empty Then

                                                    Select Case dtItens(xPro).Item("DSC_UNIDADE").ToString.ToUpper
                                                        Case "CAIXA"
                                                            strItensIt.sUnidade = "CX"
                                                        Case "QUILOGRAMA"
                                                            strItensIt.sUnidade = "KG"
                                                        Case "LITRO"
                                                            strItensIt.sUnidade = "LT"
                                                        Case "METRO"
                                                            strItensIt.sUnidade = "MT"
                                                        Case "PACOTE"
                                                            strItensIt.sUnidade = "PC"
                                                        Case Else
                                                            strItensIt.sUnidade = "UN"
                                                    End Select
                                                Else
                                                    strItensIt.sUnidade = "UN"
                                                End If

                                                ' PIS and COFINS come from the percentage columns,
                                                ' ICMS and IPI from the value columns, and dicmsst
                                                ' from PER_SITUACAO. Item-level additions and
                                                ' freight are always zero.
                                                strItensIt.dAcrescimo = 0
                                                strItensIt.dCofins = dtItens(xPro).Item("PER_COFINS")
                                                strItensIt.dDesconto = dtItens(xPro).Item("VLR_DESC")
                                                strItensIt.dFrete = 0
                                                strItensIt.dIcms = dtItens(xPro).Item("VLR_ICMS")
                                                strItensIt.dIpi = dtItens(xPro).Item("VLR_IPI")
                                                strItensIt.dPis = dtItens(xPro).Item("PER_PIS")
                                                strItensIt.dQtdPed = dtItens(xPro).Item("QTD_PEDIDO")
                                                strItensIt.dTotal = dtItens(xPro).Item("VLR_LIQUIDO")
                                                strItensIt.dValorItem = dtItens(xPro).Item("VLR_ITEM")
                                                strItensIt.dicmsst = dtItens(xPro).Item("PER_SITUACAO")
                                                strItensIt.dFcp = dtItens(xPro).Item("VLR_FCP")
                                                strdadInt.strItens.Add(strItensIt)
                                            Next

                                            ' Each purchase is sent with one cash payment of a
                                            ' single instalment whose value is the full note
                                            ' total.
                                            strPagtoIt = New ClassYandeh.Pagamento
                                            strPagtoIt.strParcela = New List(Of ClassYandeh.Parcela)
                                            strPagtoIt.sAutorizacao = String.Empty
                                            strPagtoIt.sBandeira = String.Empty
                                            strPagtoIt.sBin = String.Empty
                                            strPagtoIt.sCodFin = String.Empty
                                            strPagtoIt.sCodPagto = String.Empty
                                            strPagtoIt.sNsu = String.Empty
                                            strPagtoIt.sCondicao = "A VISTA"
                                            strPagtoIt.sMetodo = "DINHEIRO"

                                            strParcelaIt = New ClassYandeh.Parcela
                                            strParcelaIt.iParcela = 1
                                            strParcelaIt.iPrazo = 1
                                            strParcelaIt.dValor = dsVda.Tables(0).Rows(xNota).Item("VLR_NOTA")
                                            strPagtoIt.strParcela.Add(strParcelaIt)
                                            strdadInt.strPagamento.Add(strPagtoIt)

                                            strDadosIntegra.Add(strdadInt)

                                            ' Batches follow the same index rule as clients, first
                                            ' at xNota = 100 with 101 notes, but there is no pause
                                            ' between purchase batches.
                                            If xNota > 0 AndAlso xNota Mod Convert.ToInt32(sEnvio) = 0 Then
                                                iRet = ClassYandeh.SellIn(Me, strDadosIntegra, strDadosApi, sTrace = "S")
                                                If Not iRet Then
                                                    ' The failure message shows the date of the first
                                                    ' note in the unsent batch, and the function leaves
                                                    ' without writing the Compra timestamp.
                                                    GravaMsg("Não Foi Possível Enviar Dados de Integração " & strDadosIntegra(0).sDtNota & ")!", False, True)
                                                    Exit Function
                                                Else
                                                    ' After a successful send a new list starts the next
                                                    ' batch.
                                                    strDadosIntegra = New List(Of ClassYandeh.DadosSellin)
                                                End If
                                            End If
                                        Next

                                        ' Sends any notes left over. If the loop ended exactly on
                                        ' a batch boundary the list is empty, and iRet keeps the
                                        ' result of the last batch.
                                        If strDadosIntegra.Count > 0 Then
                                            iRet = ClassYandeh.SellIn(Me, strDadosIntegra, strDadosApi, sTrace = "S")
                                            If Not iRet Then
                                                GravaMsg("Não Foi Possível Enviar Dados de Integração " & strDadosIntegra(0).sDtNota & ")!", False, True)
                                                Exit Function
                                            End If
                                        End If
                                        ' The Compra timestamp is written only after a successful
                                        ' final send.
                                        If iRet Then
                                            objINI.VarIni("Integracao", "Compra", _oData.DToST(Date.Now, False), sPatch, "W")
                                        End If

                                    Else
                                        iRet = True
                                    End If

                                    GravaInfo("Compras Finalizada" & sDtaIni, False)
                                End If

                            Case OpeIntegracao.Estoque
                                sTitstant = "ESTOQUE"
                                ' Stock is not queried here; the quantities come from the items
                                ' already loaded in strvda.
                                GravaInfo("Verificando Estoque", False)

                                ' A Nothing or empty list sends nothing, and iRet stays False.
                                If strvda IsNot Nothing AndAlso strvda.Count > 0 Then
                                    For xEst As Integer = 0 To strvda.Count - 1
                                        GravaInfo("Estoque Integracao " & CType(xEst + 1, String), False)
                                        ' Sales without items, and items with an empty product
                                        ' code, are skipped.
                                        If strvda(xEst).strItens IsNot Nothing AndAlso strvda(xEst).strItens.Count > 0 Then
                                            For xItem As Integer = 0 To strvda(xEst).strItens.Count - 1
                                                If strvda(xEst).strItens IsNot Nothing Then
                                                    If strvda(xEst).strItens(xItem).sCOD_PRODUTO <> String.Empty Then
                                                        strEstoque = New ClassYandeh.Estoque
                                                        With strvda(xEst).strItens(xItem)
                                                            ' The product code is sent as the EAN. The in-stock
                                                            ' flag is True only for a positive quantity, and the
                                                            ' management flag is always False.
                                                            strEstoque.sEan = .sCOD_PRODUTO
                                                            strEstoque.dQtdEst = .dQTD_ESTOQUE
                                                            If .dQTD_ESTOQUE > 0 Then
                                                                strEstoque.bEstoque = True
                                                            Else
                                                                strEstoque.bEstoque = False
                                                            End If
                                                            strEstoque.dGerencial = False
                                                            ' Each item is sent on its own. An exception becomes
                                                            ' False with the EAN logged, and then the general
                                                            ' failure message ends the function. The first
                                                            ' failing item therefore stops all remaining items,
                                                            ' and after a full loop iRet holds the last item's
                                                            ' result.
                                                            Try
                                                                ' The sale date-time of the enclosing sale, not the
                                                                ' current time, goes with each stock update.
                                                                iRet = ClassYandeh.AtuEstoque(Me, strDadosApi, strEstoque, sTrace = "S", strvda(xEst).strVenda.sDTA_HRA_VENDA)
                                                            Catch ex As Exception
                                                                iRet = False
                                                                GravaMsg("Não Foi Possível Atualizar Estoque (" & strEstoque.sEan & ")!", False, True)
                                                            End Try
                                                            If Not iRet Then
                                                                GravaMsg("Não Foi Possível Atualizar Estoque na Integração!", False, True)
                                                                Exit Function
                                                            End If
                                                        End With
                                                    End If
                                                End If
                                            Next

                                        End If
                                    Next
                                    GravaInfo("Estoque Finalizado!", False)
                                End If
                            Case OpeIntegracao.Produto
                                sTitstant = "PRODUTO"
                                If VerDadosInicial(Me, oServer, cmdIntegra.Connection, True, False, ProPublicas.sCodLoja, True, False, False, TipoConexao.ModuloAtu, False) Then
                                    GravaInfo("Verificando Produto " & sDtaIni, False)
                                    ' Product rows are read for the store and date range. A failed
                                    ' read or zero rows sends nothing, and iRet is left as it was.
                                    cmdIntegra.CommandText = ClassCommand.Produto_Integracao(ProPublicas.sCodLoja, sDtaIni, sDtaFinal)
                                    If _adoSql.GenericReadSql(dtEstoqueGeral, cmdIntegra, "Produto", Nothing, False) Then
                                        If dtEstoqueGeral.Rows.Count > 0 Then

                                            ' Same file as sPatch: Windows paths are
                                            ' case-insensitive, so "VALNEVIK.ini" and "valnevik.ini"
                                            ' name one file.
                                            objINI.VarIni("Integracao", "Produto", sCodProdant, CurDir() & "\VALNEVIK.ini", "R")
                                            ' Resuming works as for clients. Rows are skipped
                                            ' until COD_PRODUTO equals the saved key, and once a
                                            ' row is processed the key is cleared, so every later
                                            ' row passes.
                                            For xPro As Integer = 0 To dtEstoqueGeral.Rows.Count - 1
                                                strProduto = New ClassYandeh.Produto
                                                If sCodProdant = String.Empty OrElse sCodProdant = dtEstoqueGeral.Rows(xPro).Item("COD_PRODUTO").ToString Then

                                                    Dim drDados As DataRow
                                                    drDados = dtEstoqueGeral.Rows(xPro)
                                                    ' The key tracks the current product so that a batch
                                                    ' send can save it as the resume point.
                                                    sCodProdant = drDados.Item("COD_PRODUTO").ToString

                                                    ' Category, supplier document and brand are always
                                                    ' empty. Type and visibility are fixed at "simple"
                                                    ' and "B".
                                                    strProduto.sCategoria = String.Empty
                                                    strProduto.sCnpjFornecedor = String.Empty
                                                    strProduto.sCodFabricante = drDados.Item("COD_FABRICANTE").ToString
                                                    If drDados.Item("DSC_PRODUTO") IsNot DBNull.Value AndAlso drDados.Item("DSC_PRODUTO").ToString.Trim <> String.Empty Then
                                                        strProduto.sDescricao = objAUX.TiraCaracter(drDados.Item("DSC_PRODUTO").ToString).Trim

                                                    ElseIf drDados.Item("DSC_TECNICO") IsNot DBNull.Value AndAlso drDados.Item("DSC_TECNICO").ToString.Trim <> String.Empty Then
                                                        strProduto.sDescricao = objAUX.TiraCaracter(drDados.Item("DSC_TECNICO").ToString).Trim
                                                    Else
                                                        strProduto.sDescricao = "BRANCO"
                                                    End If
                                                    ' COD_PRODUTO is sent as the EAN, and the
                                                    ' manufacturer and line names are cleaned with
                                                    ' TiraCaracter.
                                                    strProduto.sEan = drDados.Item("COD_PRODUTO").ToString
                                                    strProduto.sFabricante = objAUX.TiraCaracter(drDados.Item("DSC_FANTASIA").ToString).Trim
                                                    strProduto.sLinha = objAUX.TiraCaracter(drDados.Item("DSC_LINHA_PRODUTO").ToString).Trim
                                                    strProduto.sMarca = String.Empty
                                                    strProduto.sTipo = "simple"
                                                    strProduto.sVisibilidade = "B"
                                                    strProduto.dEstoque = drDados.Item("QTA_ESTOQUE")

                                                    ' Attribute 1 is filled only when its description is
                                                    ' present.
                                                    If drDados.Item("DSC_ATRIBUTO_1").ToString <> String.Empty Then
                                                        strProduto.strAtributo.sCodAtributo = drDados.Item("COD_ATRIBUTO_1").ToString
                                                        strProduto.strAtributo.sDscAtributo = objAUX.TiraCaracter(drDados.Item("DSC_ATRIBUTO_1").ToString).Trim
                                                    End If
                                                    ' A positive VLR_FINAL marks a promotion. dValor
                                                    ' takes the regular VALOR_VENDA, and dPromo takes
                                                    ' VLR_FINAL, each converted to Decimal through its
                                                    ' text form. A null start or end date leaves that
                                                    ' bound unset. Otherwise the end is stretched to
                                                    ' 23:59:59 and the start set to 00:00:00, so the
                                                    ' whole first and last days are included.
                                                    If drDados.Item("VLR_FINAL") > 0 Then
                                                        strProduto.strPromocao.dValor = CType(drDados.Item("VALOR_VENDA").ToString, Decimal)
                                                        strProduto.strPromocao.dPromo = CType(drDados.Item("VLR_FINAL").ToString, Decimal)

                                                        If drDados.Item("DTA_FIMVAL") IsNot DBNull.Value Then
                                                            strProduto.strPromocao.sDtFinal = _oData.DToM(drDados.Item("DTA_FIMVAL")) & " 23:59:59"
                                                        End If

                                                        If drDados.Item("DTA_INIVAL") IsNot DBNull.Value Then
                                                            strProduto.strPromocao.sDtInicio = _oData.DToM(drDados.Item("DTA_INIVAL")) & " 00:00:00"
                                                        End If
                                                    End If
                                                    drDados = Nothing

                                                    lstProduto.Add(strProduto)

                                                    ' The same batch rule as clients applies, first at
                                                    ' xPro = 100 with 101 products. This log line shows
                                                    ' the zero-based index, while the other lines show
                                                    ' index + 1.
                                                    If xPro > 0 AndAlso xPro Mod Convert.ToInt32(sEnvio) = 0 Then
                                                        GravaInfo("Enviando Produto (int.) " & CType(xPro, String), False)

                                                        If Not ClassYandeh.CadastraProduto(Me, strDadosApi, lstProduto, sTrace = "S") Then
                                                            GravaMsg("Não Foi Possivel Cadastrar Produto", False, True)
                                                            Exit Function
                                                        End If
                                                        ' After a successful batch, the code of the last
                                                        ' product sent is saved. The list is then cleared
                                                        ' and the run pauses for the configured interval.
                                                        objINI.VarIni("Integracao", "Produto", sCodProdant, sPatch, "W")

                                                        sCodProdant = String.Empty
                                                        lstProduto.Clear()
                                                        Thread.Sleep(Convert.ToInt32(sIntervalo) * 1000)
                                                    Else
                                                        ' Rows that are not batch boundaries clear the key,
                                                        ' so every later row passes the filter.
                                                        GravaInfo("Produto (integração) " & CType(xPro + 1, String), False)
                                                        sCodProdant = String.Empty
                                                    End If
                                                End If
                                            Next

                                            ' Sends the remaining products and clears the key, so
                                            ' the completion step below runs.
                                            If lstProduto.Count > 0 Then
                                                If Not ClassYandeh.CadastraProduto(Me, strDadosApi, lstProduto, sTrace = "S") Then
                                                    GravaMsg("Não Foi Possivel Cadastrar Produto ", False, True)
                                                    Exit Function
                                                End If
                                                GravaInfo("Produto (integração) finalizado", False)
                                                sCodProdant = String.Empty
                                            End If
                                            ' The key is still set only when the saved product was
                                            ' never found among the rows. Otherwise the Produto
                                            ' resume key is deleted and CadProduto gets the
                                            ' current timestamp.
                                            If sCodProdant = String.Empty Then
                                                objINI.DelChave("Integracao", "Produto", sPatch)
                                                objINI.VarIni("Integracao", "CadProduto", _oData.DToST(Date.Now, False), sPatch, "W")
                                            End If

                                        End If
                                    End If

                                    GravaInfo("Produto Finalizado" & sDtaIni, False)
                                End If
                            Case OpeIntegracao.Venda
                                sTitstant = "VENDA"
                                GravaInfo("Verificando Venda", False)

                                ' When strvda holds no sales, the Else sets iRet to True without
                                ' sending anything.
                                If strvda.Count > 0 Then

                                    ' The terminal and user lookups run on the form's main
                                    ' connection, not on one obtained through VerDadosInicial.
                                    cmdIntegra.Connection = _oComando.Connection
                                    ' The terminal table supplies FLG_TIPO_TERMINAL for each sale,
                                    ' and the user table supplies the operator's name and
                                    ' document.
                                    cmdIntegra.CommandText = ClassCommand.BuscaTerminal(ProPublicas.sCodLoja)
                                    _adoSql.GenericReadSql(dtTerminal, cmdIntegra, "Terminal", Nothing, True)

                                    cmdIntegra.CommandText = ClassCommand.SelectUsuario
                                    _adoSql.GenericReadSql(dtUsuario, cmdIntegra, "Usuario", Nothing, True)

                                    ' The saved sale key is read back. It is kept only if its date
                                    ' falls within the dates of this batch of sales.
                                    objINI.VarIni("Integracao", "EnvVenda", sEnvVda, sPatch, "R")
                                    Dim dtData As Date
                                    If sEnvVda <> String.Empty Then
                                        ' The date is taken from position 8 of the saved key, so
                                        ' this expects an eight-character date starting right
                                        ' after a seven-character sale number and a space.
                                        dtData = _oData.SToD(sEnvVda.Substring(8, 8))
                                        Dim dtNota As Date

                                        ' The first sale's date comes from its sale record, or
                                        ' from its cash-movement record when the sale has no date.
                                        ' With neither, the saved key is discarded and the run
                                        ' starts from the first sale.
                                        If strvda(0).strVenda.sDTA_HRA_VENDA IsNot Nothing Then
                                            dtNota = _oData.SToD(strvda(0).strVenda.sDTA_HRA_VENDA.Substring(0, 8))
                                        ElseIf strvda(0).strMovCx.sDTA_HRA_VENDA IsNot Nothing Then
                                            dtNota = _oData.SToD(strvda(0).strMovCx.sDTA_HRA_VENDA.Substring(0, 8))
                                        Else
                                            sEnvVda = String.Empty
                                        End If

                                        Dim dtNota2 As Date
                                        If strvda(strvda.Count - 1).strVenda.sDTA_HRA_VENDA IsNot Nothing Then
                                            dtNota2 = _oData.SToD(strvda(strvda.Count - 1).strVenda.sDTA_HRA_VENDA.Substring(0, 8))
                                        ElseIf strvda(strvda.Count - 1).strMovCx.sDTA_HRA_VENDA IsNot Nothing Then
                                            dtNota2 = _oData.SToD(strvda(strvda.Count - 1).strMovCx.sDTA_HRA_VENDA.Substring(0, 8))
                                        Else
                                            sEnvVda = String.Empty
                                        End If

                                        ' A saved date earlier than the first sale or later than
                                        ' the last sale also drops the key, so every sale in the
                                        ' list is sent.
                                        If dtData < dtNota OrElse dtData > dtNota2 Then
                                            sEnvVda = String.Empty
                                        End If
                                    End If

                                    For xVda As Integer = 0 To strvda.Count - 1
                                        GravaInfo("Venda Integracao " & CType(xVda + 1, String), False)
                                        ' Sales with no number, and sales marked "D", are skipped.
                                        ' Their position in the list still counts toward the batch
                                        ' index.
                                        If strvda(xVda).strVenda.sNRO_VENDA IsNot Nothing AndAlso strvda(xVda).strVenda.sNRO_VENDA <> String.Empty AndAlso strvda(xVda).strVenda.sSTS_DEVOLUCAO <> "D" Then
                                            ' While a resume key is set, sales are skipped until
                                            ' the one whose number and date-time form the same
                                            ' key. That sale is sent again, and the key then moves
                                            ' with each processed sale.
                                            If sEnvVda = String.Empty OrElse sEnvVda = strvda(xVda).strVenda.sNRO_VENDA & " " & strvda(xVda).strVenda.sDTA_HRA_VENDA Then
                                                sEnvVda = strvda(xVda).strVenda.sNRO_VENDA & " " & strvda(xVda).strVenda.sDTA_HRA_VENDA
                                                ' The first eight characters of the sale date-time
                                                ' are kept so that they can be saved as the Venda
                                                ' entry after a successful batch.
                                                sVenda = strvda(xVda).strVenda.sDTA_HRA_VENDA.Substring(0, 8)
                                                Dim dVlrItem As Decimal = 0
                                                strDadosVda.strPagamento = New List(Of ClassYandeh.Pagamento)
                                                strDadosVda.strItens = New List(Of ClassYandeh.Itens)

                                                ' A sale marked "C" is sent as cancelled with
                                                ' operation "E". Any other status is sent as an
                                                ' active sale with operation "S".
                                                If strvda(xVda).strVenda.sSTS_VENDA <> "C" Then
                                                    strDadosVda.sCanc = "N"
                                                    strDadosVda.sOperacao = "S"
                                                Else
                                                    strDadosVda.sCanc = "S"
                                                    strDadosVda.sOperacao = "E"
                                                End If
                                                ' The store document loses dots, spaces, slashes and
                                                ' dashes, then gets the same 11/14-character padding
                                                ' or cut used for clients.
                                                strDadosVda.sCnpjLoja = drEmpresa.Item("NRO_CNPJ").ToString.Replace(".", "").Replace(" ", "").Replace("/", "").Replace("-", "").Trim
                                                If strDadosVda.sCnpjLoja.Length < 11 Then
                                                    strDadosVda.sCnpjLoja = objSTR.PadL(strDadosVda.sCnpjLoja, 11, "0"c)
                                                ElseIf strDadosVda.sCnpjLoja.Length > 11 AndAlso strDadosVda.sCnpjLoja.Length < 14 Then
                                                    strDadosVda.sCnpjLoja = objSTR.PadL(strDadosVda.sCnpjLoja, 14, "0"c)
                                                ElseIf strDadosVda.sCnpjLoja.Length > 14 Then
                                                    strDadosVda.sCnpjLoja = strDadosVda.sCnpjLoja.Substring(0, 14)
                                                End If


                                                ' COO and CCF start from the sale's counters. The
                                                ' terminal-type rules and the defaults further down
                                                ' may replace them.
                                                strDadosVda.sCoo = strvda(xVda).strVenda.iCOO
                                                strDadosVda.sCcf = strvda(xVda).strVenda.iCCF

                                                ' The buyer document comes from the first strDados
                                                ' entry, with dots removed. When there is no entry,
                                                ' or its document is Nothing, it is sent empty.
                                                If strvda(xVda).strDados.Count > 0 AndAlso strvda(xVda).strDados.Item(0).sNRO_CGCPF IsNot Nothing Then
                                                    strDadosVda.sCpfComprador = strvda(xVda).strDados.Item(0).sNRO_CGCPF.Replace(".", "")
                                                Else
                                                    strDadosVda.sCpfComprador = String.Empty
                                                End If
                                                ' The time part is read from characters 9 to 16 of
                                                ' the sale date-time, so that value must have its
                                                ' time starting at position 9.
                                                strDadosVda.sDtVenda = _oData.SToM(strvda(xVda).strVenda.sDTA_HRA_VENDA) & "T" & strvda(xVda).strVenda.sDTA_HRA_VENDA.Substring(9, 8)
                                                strDadosVda.sId = strvda(xVda).strVenda.sNRO_VENDA
                                                strDadosVda.sTransacao = "V"

                                                ' The cashier code is looked up among the system
                                                ' users. The same user name fills both operator and
                                                ' seller, and the document is sent only when
                                                ' ValidCGCPF accepts it.
                                                dtItens = dtUsuario.Select("COD_USUARIO_SISTEMA = '" & strvda(xVda).strVenda.sCOD_CAIXA & "'")

                                                If dtItens.Length > 0 Then
                                                    strDadosVda.sNomeOperador = dtItens(0).Item("DSC_USUARIO_SISTEMA").ToString
                                                    strDadosVda.sNomeVendedor = dtItens(0).Item("DSC_USUARIO_SISTEMA").ToString
                                                    If objAUX.ValidCGCPF(dtItens(0).Item("NRO_CGCPF").ToString) Then
                                                        strDadosVda.sCpfVendedor = dtItens(0).Item("NRO_CGCPF").ToString
                                                    Else
                                                        strDadosVda.sCpfVendedor = String.Empty
                                                    End If

                                                Else
                                                    strDadosVda.sCpfVendedor = String.Empty
                                                    strDadosVda.sNomeOperador = String.Empty
                                                    strDadosVda.sNomeVendedor = String.Empty
                                                End If
                                                ' A sale with no terminal code is sent as device
                                                ' "1". The terminal field itself stays empty.
                                                If strvda(xVda).strVenda.sCOD_TERMINAL = String.Empty Then
                                                    strDadosVda.sNroDispositivo = "1"
                                                Else
                                                    strDadosVda.sNroDispositivo = strvda(xVda).strVenda.sCOD_TERMINAL
                                                End If
                                                strDadosVda.sNroVda = strvda(xVda).strVenda.sNRO_VENDA
                                                strDadosVda.sSerie = PegaSerie(strDadosVda.sNroDispositivo, dtSerieECF)
                                                strDadosVda.sTerminal = strvda(xVda).strVenda.sCOD_TERMINAL

                                                ' The sale discount is the cashier percentage
                                                ' applied to the sale value, plus 0.004, then
                                                ' formatted to two decimals. For example, 10% of
                                                ' 123.45 gives 12.345, which becomes 12.349 before
                                                ' FormatDec.
                                                strDadosVda.dDesconto = Auxiliares.Publicas.objAUX.FormatDec(CStr(Convert.ToDouble(strvda(xVda).strVenda.dPER_DSC_CAIXA * strvda(xVda).strVenda.dVLR_VENDA / 100) + 0.004), 2, True)
                                                ' Subtotal and total both start as the sale value
                                                ' minus that discount. The item reconciliation below
                                                ' may replace them.
                                                strDadosVda.dSubTotal = strvda(xVda).strVenda.dVLR_VENDA - strDadosVda.dDesconto
                                                strDadosVda.dTotal = strvda(xVda).strVenda.dVLR_VENDA - strDadosVda.dDesconto

                                                ' When the terminal list is empty, the type and key
                                                ' are not set in this block. The fallbacks that
                                                ' follow then work on whatever values strDadosVda
                                                ' already holds.
                                                If dtTerminal.Rows.Count > 0 Then
                                                    dtItens = dtTerminal.Select("COD_TERMINAL = '" & strvda(xVda).strVenda.sCOD_TERMINAL & "'")

                                                    If dtItens.Length > 0 Then
                                                        ' F is sent as "ecf" with no key, G as "nfce", N as
                                                        ' "nfe", S as "sat", and any other flag as "ecf".
                                                        Select Case dtItens(0).Item("FLG_TIPO_TERMINAL")
                                                            Case "F"
                                                                strDadosVda.sTipo = "ecf"
                                                                strDadosVda.sChave = String.Empty

                                                            Case "G"
                                                                strDadosVda.sTipo = "nfce"
                                                                strDadosVda.sChave = strvda(xVda).strVenda.sKEY_ACESSO
                                                                ' For G terminals, when the key is longer than 24
                                                                ' characters, the three characters at zero-based
                                                                ' positions 21 to 23 are prefixed to the terminal
                                                                ' code to form the series. COO becomes the sale
                                                                ' number.
                                                                sSerieTerm = String.Empty
                                                                If strDadosVda.sChave.Length > 24 Then
                                                                    sSerieTerm = strDadosVda.sChave.Substring(21, 3)
                                                                End If
                                                                If sSerieTerm <> String.Empty AndAlso sSerieTerm <> "000000" AndAlso strDadosVda.sSerie <> sSerieTerm Then
                                                                    strDadosVda.sSerie = sSerieTerm & strvda(xVda).strVenda.sCOD_TERMINAL
                                                                End If
                                                                strDadosVda.sCoo = strvda(xVda).strVenda.sNRO_VENDA

                                                                sSerieTerm = String.Empty
                                                                ' For G terminals with a key longer than 34
                                                                ' characters, the nine characters at positions 24 to
                                                                ' 32 replace CCF when they differ from it.
                                                                If strDadosVda.sChave.Length > 34 Then
                                                                    sSerieTerm = strDadosVda.sChave.Substring(24, 9)
                                                                End If
                                                                If sSerieTerm <> String.Empty AndAlso sSerieTerm <> "000000" AndAlso strDadosVda.sCcf <> sSerieTerm Then
                                                                    strDadosVda.sCcf = sSerieTerm
                                                                End If

                                                            Case "N"
                                                                strDadosVda.sTipo = "nfe"
                                                                strDadosVda.sChave = strvda(xVda).strVenda.sKEY_ACESSO

                                                            Case "S"
                                                                strDadosVda.sTipo = "sat"
                                                                strDadosVda.sChave = strvda(xVda).strVenda.sKEY_ACESSO
                                                                ' For S terminals with a key longer than 34
                                                                ' characters, the nine characters at positions 21 to
                                                                ' 29 become the series. COO becomes the sale number.
                                                                sSerieTerm = String.Empty
                                                                If strDadosVda.sChave.Length > 34 Then
                                                                    sSerieTerm = strDadosVda.sChave.Substring(21, 9)
                                                                End If
                                                                If sSerieTerm <> String.Empty AndAlso sSerieTerm <> "000000" AndAlso strDadosVda.sSerie <> sSerieTerm Then
                                                                    strDadosVda.sSerie = sSerieTerm
                                                                End If
                                                                strDadosVda.sCoo = strvda(xVda).strVenda.sNRO_VENDA

                                                                sSerieTerm = String.Empty
                                                                ' For S terminals with a key longer than 37
                                                                ' characters, the six characters at positions 30 to
                                                                ' 35 replace CCF when they differ from it.
                                                                If strDadosVda.sChave.Length > 37 Then
                                                                    sSerieTerm = strDadosVda.sChave.Substring(30, 6)
                                                                End If

                                                                If sSerieTerm <> String.Empty AndAlso sSerieTerm <> "000000" AndAlso strDadosVda.sCcf <> sSerieTerm Then
                                                                    strDadosVda.sCcf = sSerieTerm
                                                                End If

                                                            Case Else
                                                                strDadosVda.sTipo = "ecf"
                                                                strDadosVda.sChave = String.Empty
                                                        End Select
                                                    Else
                                                        ' When the terminal code is not in the table, a
                                                        ' positive COO marks the sale as "ecf". Otherwise it
                                                        ' is sent as "nfe" with the sale's key.
                                                        If strvda(xVda).strVenda.iCOO > 0 Then
                                                            strDadosVda.sTipo = "ecf"
                                                            strDadosVda.sChave = String.Empty
                                                        Else
                                                            strDadosVda.sTipo = "nfe"
                                                            strDadosVda.sChave = strvda(xVda).strVenda.sKEY_ACESSO
                                                        End If
                                                    End If
                                                End If

                                                ' A non-ecf type with an empty key is sent as "ecf"
                                                ' instead, with COO falling back to the sale number.
                                                If strDadosVda.sTipo <> "ecf" AndAlso strDadosVda.sChave IsNot Nothing AndAlso strDadosVda.sChave = String.Empty Then
                                                    strDadosVda.sTipo = "ecf"
                                                    strDadosVda.sChave = String.Empty
                                                    If strDadosVda.sCoo Is Nothing OrElse strDadosVda.sCoo = String.Empty Then
                                                        strDadosVda.sCoo = strDadosVda.sNroVda
                                                    End If
                                                End If
                                                ' An empty or "0" COO or CCF is replaced by the sale
                                                ' number.
                                                If strDadosVda.sCoo Is Nothing OrElse strDadosVda.sCoo = String.Empty OrElse strDadosVda.sCoo = "0" Then
                                                    strDadosVda.sCoo = strDadosVda.sNroVda
                                                End If
                                                If strDadosVda.sCcf Is Nothing OrElse strDadosVda.sCcf = String.Empty OrElse strDadosVda.sCcf = "0" Then
                                                    strDadosVda.sCcf = strDadosVda.sNroVda
                                                End If
                                                ' A series longer than ten characters keeps only its
                                                ' last ten. For example, "12345678901" becomes
                                                ' "2345678901". An empty or "0" series falls back to
                                                ' the terminal code.
                                                If strDadosVda.sSerie IsNot Nothing AndAlso strDadosVda.sSerie <> String.Empty AndAlso strDadosVda.sSerie.Length > 10 Then
                                                    strDadosVda.sSerie = strDadosVda.sSerie.Substring(strDadosVda.sSerie.Length - 10, 10)
                                                ElseIf strDadosVda.sSerie Is Nothing OrElse strDadosVda.sSerie = String.Empty OrElse strDadosVda.sSerie = "0" Then
                                                    strDadosVda.sSerie = strDadosVda.sTerminal
                                                End If

                                                For xItem As Integer = 0 To strvda(xVda).strItens.Count - 1
                                                    strItensVda = New ClassYandeh.Itens
                                                    strItensVda.dAcrescimo = 0
                                                    strItensVda.dCofins = 0
                                                    ' The three per-unit discounts are added and
                                                    ' multiplied by the quantity, and a negative result
                                                    ' is sent as zero. For example, 0.50 + 0.20 + 0 with
                                                    ' quantity 3 gives 2.10.
                                                    strItensVda.dDesconto = strvda(xVda).strItens(xItem).dVLR_DESC_1 + strvda(xVda).strItens(xItem).dVLR_DESC_2 + strvda(xVda).strItens(xItem).dVLR_DESC_3
                                                    strItensVda.dDesconto = strItensVda.dDesconto * strvda(xVda).strItens(xItem).dQTD_PEDIDO
                                                    If strItensVda.dDesconto < 0 Then
                                                        strItensVda.dDesconto = 0
                                                    End If
                                                    strItensVda.dFrete = 0
                                                    strItensVda.dIcms = strvda(xVda).strItens(xItem).dVLR_ICMS
                                                    strItensVda.dIpi = strvda(xVda).strItens(xItem).dVLR_IPI
                                                    strItensVda.dPis = 0
                                                    strItensVda.dQtdPed = strvda(xVda).strItens(xItem).dQTD_PEDIDO
                                                    ' The item total is unit price times quantity,
                                                    ' before the item discount is taken off.
                                                    strItensVda.dTotal = strvda(xVda).strItens(xItem).dVLR_ITEM * strvda(xVda).strItens(xItem).dQTD_PEDIDO
                                                    strItensVda.dValorItem = strvda(xVda).strItens(xItem).dVLR_ITEM

                                                    ' Only item status "C" is sent as cancelled.
                                                    If strvda(xVda).strItens(xItem).sSTS_ITEM_MOVIMENTACAO <> "C" Then
                                                        strItensVda.sCanc = "N"
                                                    Else
                                                        strItensVda.sCanc = "S"
                                                    End If

                                                    ' Sale items are always sent with CFOP 0 and with
                                                    ' zero PIS and COFINS.
                                                    strItensVda.iCfop = 0

                                                    strItensVda.sCodProd = strvda(xVda).strItens(xItem).sCOD_PRODUTO
                                                    ' Sale item descriptions only have backslashes
                                                    ' doubled and double quotes removed. Asterisks and
                                                    ' line breaks are not stripped here.
                                                    strItensVda.sDscProd = strvda(xVda).strItens(xItem).sDSC_PRODUTO.Replace("\", "\\").Replace(Chr(34), "")
                                                    strItensVda.sIsbn = String.Empty
                                                    ' The unit candidates are checked in the same order
                                                    ' as for purchase items, but they come from the
                                                    ' item's own code and description fields.
                                                    If strvda(xVda).strItens(xItem).sCOD_UNIDADE IsNot Nothing AndAlso strvda(xVda).strItens(xItem).sCOD_UNIDADE.ToString <> String.Empty AndAlso sUnidVda.IndexOf(strvda(xVda).strItens(xItem).sCOD_UNIDADE.ToString & ";") >= 0 Then
                                                        strItensVda.sUnidade = strvda(xVda).strItens(xItem).sCOD_UNIDADE.ToString
                                                    ElseIf strvda(xVda).strItens(xItem).sDSC_UNIDADE IsNot Nothing AndAlso strvda(xVda).strItens(xItem).sDSC_UNIDADE.ToString <> String.Empty AndAlso sUnidVda.IndexOf(strvda(xVda).strItens(xItem).sDSC_UNIDADE.ToString.Trim.Substring(0, 2) & ";") >= 0 Then
                                                        strItensVda.sUnidade = strvda(xVda).strItens(xItem).sDSC_UNIDADE.ToString.Trim.Substring(0, 2)
                                                    Else
                                                        If strvda(xVda).strItens(xItem).sDSC_UNIDADE IsNot Nothing AndAlso strvda(xVda).strItens(xItem).sDSC_UNIDADE.ToString <> String.Empty Then

                                                            Select Case strvda(xVda).strItens(xItem).sDSC_UNIDADE.ToString.ToUpper
                                                                Case "CAIXA"
                                                                    strItensVda.sUnidade = "CX"
                                                                Case "QUILOGRAMA"
                                                                    strItensVda.sUnidade = "KG"
                                                                Case "LITRO"
                                                                    strItensVda.sUnidade = "LT"
                                                                Case "METRO"
                                                                    strItensVda.sUnidade = "MT"
                                                                Case "PACOTE"
                                                                    strItensVda.sUnidade = "PC"
                                                                Case Else
                                                                    strItensVda.sUnidade = "UN"
                                                            End Select
                                                        Else
                                                            strItensVda.sUnidade = "UN"
                                                        End If
                                                        strItensVda.sUnidade = "UN"
                                                    End If
                                                    strItensVda.dicmsst = strvda(xVda).strItens(xItem).dPER_SITUACAO
                                                    strItensVda.dFcp = strvda(xVda).strItens(xItem).dVLR_FCP
                                                    ' dVlrItem adds up each item's net value. For
                                                    ' example, price 10 × quantity 3 minus a 2.10
                                                    ' discount adds 27.90.
                                                    dVlrItem += (strItensVda.dValorItem * strItensVda.dQtdPed) - strItensVda.dDesconto
                                                    strDadosVda.strItens.Add(strItensVda)
                                                Next
                                                ' If the item sum minus the sale discount differs
                                                ' from the total, the item sum itself becomes both
                                                ' total and subtotal. For example, a sale value of
                                                ' 100 with a 10 discount gives a total of 90. An
                                                ' item sum of 100 matches, but an item sum of 98
                                                ' gives 88, so the total becomes 98.
                                                If dVlrItem - strDadosVda.dDesconto <> strDadosVda.dTotal Then
                                                    strDadosVda.dTotal = dVlrItem
                                                    strDadosVda.dSubTotal = strDadosVda.dTotal
                                                End If
                                                For xPag As Integer = 0 To strvda(xVda).strPag.Count - 1
                                                    strPagtoVda = New ClassYandeh.Pagamento
                                                    strPagtoVda.strParcela = New List(Of ClassYandeh.Parcela)
                                                    ' Payment codes map as follows: 3 and 6 to card, 2
                                                    ' to cheque, 1 to cash, 9 and 10 to "PRAZO", 11 to
                                                    ' boleto, and anything else to "OUTROS". Card,
                                                    ' cheque and boleto use the sale's matching
                                                    ' instalment titles.
                                                    Select Case strvda(xVda).strPag(xPag).sCOD_MEIO_PAGAMENTO
                                                        Case 3, 6
                                                            dtPagamento = New DataTable
                                                            dtPagamento.Columns.Add("NRO_PAGAMENTO")
                                                            dtPagamento.Columns.Add("DTA_HRA_MOVIMENTACAO")
                                                            dtPagamento.Columns.Add("VLR_PAGAMENTO")
                                                            dtPagamento.Columns("VLR_PAGAMENTO").DataType = GetType(System.Decimal)
                                                            dtPagamento.Columns.Add("QTD_PARCELA")
                                                            dtPagamento.Columns.Add("QTD_PRAZO")
                                                            dtPagamento.Columns.Add("NRO_AUTORIZACAO")

                                                            ' A title belongs to this sale when its payment
                                                            ' number and movement date-time match the sale's
                                                            ' number and date-time as text. Each match adds one
                                                            ' row of parcel number, period, value and, for
                                                            ' cards, authorization.
                                                            For xTit As Integer = 0 To strvda(xVda).strTitulo.Count - 1
                                                                If strvda(xVda).strVenda.sNRO_VENDA = strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO.ToString AndAlso strvda(xVda).strVenda.sDTA_HRA_VENDA = strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO.ToString Then
                                                                    dtPagamento.Rows.Add(strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO, strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO, strvda(xVda).strTitulo(xTit).dVLR_TITULO, strvda(xVda).strTitulo(xTit).iNRO_PARCELA_ATUAL, strvda(xVda).strTitulo(xTit).iNRO_PERIODO, strvda(xVda).strTitulo(xTit).sNRO_AUTORIZACAO.ToString)
                                                                End If
                                                            Next
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty

                                                            ' A card payment with at least one matching title is
                                                            ' sent as "PARCELADO", with the first title's
                                                            ' authorization. Without titles it is sent as a
                                                            ' single "A VISTA" card payment.
                                                            If dtPagamento.Rows.Count >= 1 Then
                                                                strPagtoVda.sAutorizacao = dtPagamento.Rows(0).Item("NRO_AUTORIZACAO").ToString
                                                                strPagtoVda.sCondicao = "PARCELADO"
                                                                strPagtoVda.sMetodo = "CARTAO"
                                                            Else
                                                                strPagtoVda.sAutorizacao = String.Empty
                                                                strPagtoVda.sCondicao = "A VISTA"
                                                                strPagtoVda.sMetodo = "CARTAO"
                                                            End If

                                                            ' Each matching title becomes one parcel, with the
                                                            ' title's parcel number, its period as the term, and
                                                            ' its value.
                                                            If dtPagamento.Rows.Count > 0 Then
                                                                For xTit As Integer = 0 To dtPagamento.Rows.Count - 1
                                                                    strParcelaIt = New ClassYandeh.Parcela
                                                                    strParcelaIt.iParcela = CType(dtPagamento.Rows(xTit).Item("QTD_PARCELA"), Integer)
                                                                    strParcelaIt.iPrazo = CType(dtPagamento.Rows(xTit).Item("QTD_PRAZO"), Integer)
                                                                    strParcelaIt.dValor = CType(dtPagamento.Rows(xTit).Item("VLR_PAGAMENTO"), Decimal)
                                                                    strPagtoVda.strParcela.Add(strParcelaIt)
                                                                Next
                                                            Else
                                                                ' With no matching titles, one parcel carries the
                                                                ' payment's parcel count and value, with a term of
                                                                ' 1.
                                                                strParcelaIt = New ClassYandeh.Parcela
                                                                strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                                strParcelaIt.iPrazo = 1
                                                                strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                                strPagtoVda.strParcela.Add(strParcelaIt)
                                                            End If
                                                        Case 2
                                                            dtPagamento = New DataTable
                                                            dtPagamento.Columns.Add("NRO_PAGAMENTO")
                                                            dtPagamento.Columns.Add("DTA_HRA_MOVIMENTACAO")
                                                            dtPagamento.Columns.Add("VLR_PAGAMENTO")
                                                            dtPagamento.Columns("VLR_PAGAMENTO").DataType = GetType(System.Decimal)
                                                            dtPagamento.Columns.Add("QTD_PARCELA")
                                                            dtPagamento.Columns.Add("QTD_PRAZO")

                                                            For xTit As Integer = 0 To strvda(xVda).strTitulo.Count - 1
                                                                If strvda(xVda).strVenda.sNRO_VENDA = strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO.ToString AndAlso strvda(xVda).strVenda.sDTA_HRA_VENDA = strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO.ToString Then
                                                                    dtPagamento.Rows.Add(strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO, strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO, strvda(xVda).strTitulo(xTit).dVLR_TITULO, strvda(xVda).strTitulo(xTit).iNRO_PARCELA_ATUAL, strvda(xVda).strTitulo(xTit).iNRO_PERIODO)
                                                                End If
                                                            Next

                                                            strPagtoVda.sAutorizacao = String.Empty
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty

                                                            ' For cheques, more than one matching title means
                                                            ' "PARCELADO". One title or none means "A VISTA".
                                                            If dtPagamento.Rows.Count > 1 Then
                                                                strPagtoVda.sCondicao = "PARCELADO"
                                                                strPagtoVda.sMetodo = "CHEQUE"
                                                            Else
                                                                strPagtoVda.sCondicao = "A VISTA"
                                                                strPagtoVda.sMetodo = "CHEQUE"
                                                            End If

                                                            If dtPagamento.Rows.Count >= 1 Then
                                                                For xTit As Integer = 0 To dtPagamento.Rows.Count - 1
                                                                    strParcelaIt = New ClassYandeh.Parcela
                                                                    strParcelaIt.iParcela = CType(dtPagamento.Rows(xTit).Item("QTD_PARCELA"), Integer)
                                                                    strParcelaIt.iPrazo = CType(dtPagamento.Rows(xTit).Item("QTD_PRAZO"), Integer)
                                                                    strParcelaIt.dValor = CType(dtPagamento.Rows(xTit).Item("VLR_PAGAMENTO"), Decimal)
                                                                    strPagtoVda.strParcela.Add(strParcelaIt)
                                                                Next
                                                            Else
                                                                strParcelaIt = New ClassYandeh.Parcela
                                                                strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                                strParcelaIt.iPrazo = 1
                                                                strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                                strPagtoVda.strParcela.Add(strParcelaIt)
                                                            End If

                                                        Case 1

                                                            strPagtoVda.sAutorizacao = String.Empty
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty
                                                            ' Cash is always one "A VISTA" parcel with the
                                                            ' payment's value and a term of 1.
                                                            strPagtoVda.sCondicao = "A VISTA"
                                                            strPagtoVda.sMetodo = "DINHEIRO"

                                                            strParcelaIt = New ClassYandeh.Parcela
                                                            strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                            strParcelaIt.iPrazo = 1
                                                            strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                            strPagtoVda.strParcela.Add(strParcelaIt)
                                                        Case 9, 10

                                                            strPagtoVda.sAutorizacao = String.Empty
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty
                                                            ' Codes 9 and 10 are sent with condition and method
                                                            ' "PRAZO" and a single parcel for the payment's
                                                            ' value.
                                                            strPagtoVda.sCondicao = "PRAZO"
                                                            strPagtoVda.sMetodo = "PRAZO"
                                                            strParcelaIt = New ClassYandeh.Parcela
                                                            strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                            strParcelaIt.iPrazo = 1
                                                            strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                            strPagtoVda.strParcela.Add(strParcelaIt)
                                                        Case 11
                                                            dtPagamento = New DataTable
                                                            dtPagamento.Columns.Add("NRO_PAGAMENTO")
                                                            dtPagamento.Columns.Add("DTA_HRA_MOVIMENTACAO")
                                                            dtPagamento.Columns.Add("VLR_PAGAMENTO")
                                                            dtPagamento.Columns("VLR_PAGAMENTO").DataType = GetType(System.Decimal)
                                                            dtPagamento.Columns.Add("QTD_PARCELA")
                                                            dtPagamento.Columns.Add("QTD_PRAZO")

                                                            For xTit As Integer = 0 To strvda(xVda).strTitulo.Count - 1
                                                                If strvda(xVda).strVenda.sNRO_VENDA = strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO.ToString AndAlso strvda(xVda).strVenda.sDTA_HRA_VENDA = strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO.ToString Then
                                                                    dtPagamento.Rows.Add(strvda(xVda).strTitulo(xTit).sNRO_PAGAMENTO, strvda(xVda).strTitulo(xTit).sDTA_HRA_MOVIMENTACAO, strvda(xVda).strTitulo(xTit).dVLR_TITULO, strvda(xVda).strTitulo(xTit).iNRO_PARCELA_ATUAL, strvda(xVda).strTitulo(xTit).iNRO_PERIODO)
                                                                End If
                                                            Next

                                                            strPagtoVda.sAutorizacao = String.Empty
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty

                                                            ' For boleto, exactly one matching title gives "A
                                                            ' VISTA". Any other count, including zero, gives
                                                            ' "PARCELADO".
                                                            If dtPagamento.Rows.Count = 1 Then
                                                                strPagtoVda.sCondicao = "A VISTA"
                                                                strPagtoVda.sMetodo = "BOLETO"
                                                            Else
                                                                strPagtoVda.sCondicao = "PARCELADO"
                                                                strPagtoVda.sMetodo = "BOLETO"
                                                            End If

                                                            If dtPagamento.Rows.Count > 0 Then
                                                                For xTit As Integer = 0 To dtPagamento.Rows.Count - 1
                                                                    strParcelaIt = New ClassYandeh.Parcela
                                                                    strParcelaIt.iParcela = CType(dtPagamento.Rows(xTit).Item("QTD_PARCELA"), Integer)
                                                                    strParcelaIt.iPrazo = CType(dtPagamento.Rows(xTit).Item("QTD_PRAZO"), Integer)
                                                                    strParcelaIt.dValor = CType(dtPagamento.Rows(xTit).Item("VLR_PAGAMENTO"), Decimal)
                                                                    strPagtoVda.strParcela.Add(strParcelaIt)
                                                                Next
                                                            Else
                                                                strParcelaIt = New ClassYandeh.Parcela
                                                                strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                                strParcelaIt.iPrazo = 1
                                                                strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                                strPagtoVda.strParcela.Add(strParcelaIt)
                                                            End If
                                                        Case Else

                                                            strPagtoVda.sAutorizacao = String.Empty
                                                            strPagtoVda.sBandeira = String.Empty
                                                            strPagtoVda.sBin = String.Empty
                                                            strPagtoVda.sCodFin = String.Empty
                                                            strPagtoVda.sCodPagto = String.Empty
                                                            strPagtoVda.sNsu = String.Empty
                                                            strPagtoVda.sCondicao = "A VISTA"
                                                            ' Unknown payment codes are sent as one "A VISTA"
                                                            ' parcel with the method "OUTROS".
                                                            strPagtoVda.sMetodo = "OUTROS"
                                                            strParcelaIt = New ClassYandeh.Parcela
                                                            strParcelaIt.iParcela = strvda(xVda).strPag(xPag).iQTD_PARCELAS
                                                            strParcelaIt.iPrazo = 1
                                                            strParcelaIt.dValor = strvda(xVda).strPag(xPag).dVLR_PAGAMENTO
                                                            strPagtoVda.strParcela.Add(strParcelaIt)
                                                    End Select
                                                    strDadosVda.strPagamento.Add(strPagtoVda)

                                                Next

                                                ' The finished sale is queued for the next SellOut
                                                ' batch.
                                                strSellOut.Add(strDadosVda)

                                                ' Batches use the same index rule as the other
                                                ' sections, counting skipped sales too. There is no
                                                ' pause between sale batches. A successful send
                                                ' clears the queue and saves the current sale's key
                                                ' and date as the resume point.
                                                If xVda > 0 AndAlso xVda Mod Convert.ToInt32(sEnvio) = 0 Then

                                                    iRet = ClassYandeh.SellOut(Me, strSellOut, strDadosApi, sTrace = "S")
                                                    If Not iRet Then
                                                        ' On failure the error names the first sale in
                                                        ' strvda. The function then exits with the resume
                                                        ' key from the previous successful batch still
                                                        ' saved.
                                                        GravaMsg("Não Foi Possível Enviar Venda de Integração (" & strvda(0).strVenda.sNRO_VENDA & "-" & CStr(strvda(0).strVenda.sDTA_HRA_VENDA) & ")!", False, True)
                                                        Exit Function
                                                    Else
                                                        strSellOut.Clear()
                                                        objINI.VarIni("Integracao", "EnvVenda", sEnvVda, sPatch, "W")
                                                        ' The Venda entry receives the eight-character date
                                                        ' of the last sale in the batch just sent.
                                                        objINI.VarIni("Integracao", "Venda", sVenda, sPatch, "W")
                                                        sEnvVda = String.Empty
                                                    End If
                                                Else
                                                    ' Sales that are not batch boundaries clear the key,
                                                    ' so every following sale passes the resume filter.
                                                    sEnvVda = String.Empty
                                                End If
                                            End If

                                        ElseIf strvda.Count - 1 = xVda Then
                                            ' When the last sale in the list is one of the skipped
                                            ' ones, iRet becomes True unless a send already set
                                            ' it.
                                            If Not iRet Then
                                                iRet = True
                                            End If
                                        End If
                                    Next
                                    ' Sends any sales left in the queue and clears the key, so the
                                    ' saved EnvVenda entry is removed below.
                                    If strSellOut.Count > 0 Then

                                        iRet = ClassYandeh.SellOut(Me, strSellOut, strDadosApi, sTrace = "S")
                                        If Not iRet Then
                                            GravaMsg("Não Foi Possível Enviar Venda de Integração (" & strvda(0).strVenda.sNRO_VENDA & "-" & CStr(strvda(0).strVenda.sDTA_HRA_VENDA) & ")!", False, True)
                                            Exit Function
                                        Else
                                            sEnvVda = String.Empty
                                        End If
                                    End If

                                    ' The EnvVenda entry is deleted when the run finished
                                    ' normally. It is kept only when the saved key never matched
                                    ' any sale.
                                    If sEnvVda = String.Empty Then
                                        objINI.DelChave("Integracao", "EnvVenda", sPatch)
                                    End If
                                Else
                                    iRet = True
                                End If
                                GravaInfo("Venda Finalizada!", False)
                        End Select
                End Select

            End If
        Catch ex As System.Threading.ThreadAbortException
            ' Thread aborts are rethrown unchanged so that the abort is not wrapped in the generic
            ' error below.
            Throw ex
        Catch ex As Exception
            ' Any other error is wrapped with the section name held in sTitstant. Only the
            ' original message text is kept.
            Throw New Exception("Erro EnviaIntegracao (" & sTitstant & ")" & vbCrLf & ex.Message)
        Finally
            ' Runs on every exit, including the early Exit Function paths, to finish the progress
            ' display with an empty message and the True flag.
            GravaInfo("", True)
        End Try
        ' Reached only when no branch exited early. It returns the last value iRet was given.
        Return iRet
    End Function

End Class
