' Sends an emitter, a tax profile and a product list to an HTTP JSON service and turns its reply
' into a DataSet. Comunicar copies the Dados structure into three DataTables and assembles the
' JSON body by hand from pieces serialized by MontaJson. It then calls ExecutaApi, which picks the
' TLS protocol, fills in a default endpoint and credentials, posts the body with retries, and asks
' TrataRetorno whether the reply counts as accepted. GravaLog appends each request and reply to a
' per-date file under the working directory. Back in Comunicar, success also needs a positive
' PRODRET value in a CABECALHO table parsed from the reply.
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports System.Xml
Imports System.Text
Public Class ClassCalrelia
    ''' <summary>
    ''' Everything one call needs: connection settings (empty or Nothing values get defaults in
    ''' ExecutaApi) plus the emit, perfil and produtos payload.
    ''' </summary>
    Public Structure Dados
        Public sUrl As String
        Public sUsuario As String
        Public sSenha As String
        Public strEmit As Emitente
        Public strPerfil As Perfil
        Public strProd As List(Of Produtos)
    End Structure
    ''' <summary>
    ''' Fields are added to the emit table positionally, so their order here must match the column
    ''' order built in Comunicar.
    ''' </summary>
    Public Structure Emitente
        Public sAmbiente As String
        Public sCnpj As String
        Public sCrt As String
        Public sRegime As String
        Public sIndIE As String
        Public sUf As String
        Public sCnae As String
    End Structure

    ''' <summary>
    ''' sUf and sCaractrib go into the perfil table but their columns are removed before
    ''' serialization, so they never reach the request.
    ''' </summary>
    Public Structure Perfil
        Public sUf As String
        Public sCFOP As String
        Public sCaractrib As String
        Public sFinalidade As String
        Public sSimples As String
        Public sOrigem As String
    End Structure

    Public Structure Produtos
        Public sCodigo As String
        Public sCodInterno As String
        Public sDescricao As String
    End Structure

    ''' <summary>
    ''' Enumerador de Retorno
    ''' </summary>
    Enum Retorno
        Erro_ao_serializar_conteudo = 100
        CNPJ_Inválido = 101
        CRT_Inválido = 102
        tpConsulta_Inválido = 103
        CNPJ_não_encontrado_na_base = 104
        Consulta_impedida_Verifique_CNPJ = 105
        Excedido_número_máximo_consultas_diaria = 106
        Erro_serializar_tabelas = 107
        XML_sem_produto = 108
        Informações_do_Cabeçalho_Faltando = 109
        XML_Inválido_Tamanho_Zero = 110
        XML_Inválido_Fora_dos_Padrões = 111
        Cabeçalho_não_Informado = 112
        XML_com_tamanho_maior_que_máximo_permitido = 113
        Erro_ao_serializar_tabelas = 114
        UF_Inválido = 115
        Validade_expirada = 116
        Conexão_em_horário_não_permitido = 117
        Número_de_produtos_não_permitido = 118
        Erro_Desconhecido = 9999
    End Enum

    ''' <summary>
    ''' Returns True only when the post succeeded and the reply reports at least one product. sbAux
    ''' ends up holding the request JSON and sbRetorno the raw reply. dsRetorno is assigned only
    ''' when the post itself succeeded.
    ''' </summary>
    Public Function Comunicar(ByVal Wtela As IWin32Window, ByVal strDados As Dados, ByRef dsRetorno As DataSet, ByRef sbAux As StringBuilder, ByRef sbRetorno As StringBuilder) As Boolean
        Dim dtEmit As New DataTable
        Dim dtPerfil As New DataTable
        Dim dtProd As New DataTable


        Dim dtClass As New DataTable

        Dim sJson As String = New String(String.Empty)
        Dim sEmit As String = New String(String.Empty)
        Dim sPerfil As String = New String(String.Empty)

        Dim Obj As Auxiliares.Data = New Auxiliares.Data
        Dim xDoc As New XmlDocument

        Try
            sbAux = New StringBuilder
            sbRetorno = New StringBuilder
            Comunicar = False

            ' The perfil "uf" array comes from the company row drEmpresa, not from
            ' strDados.strPerfil.sUf. caracTrib is always sent as the single value 8.
            sEmit = """uf"":[""" & Auxiliares.Publicas.drEmpresa("UF") & """]"
            sPerfil = """caracTrib"":[8]"


            dtEmit.TableName = "emit"
            dtEmit.Columns.Add("amb")
            ' amb, crt, caracTrib and finalidade are Integer columns, so Rows.Add converts the
            ' string fields and throws on non-numeric text. The wrapping Catch then reports that
            ' as "Erro Comunicar".
            dtEmit.Columns("amb").DataType = GetType(Integer)
            dtEmit.Columns.Add("cnpj")
            dtEmit.Columns.Add("crt")
            dtEmit.Columns("crt").DataType = GetType(Integer)
            dtEmit.Columns.Add("regimeTrib")
            dtEmit.Columns.Add("indIE")
            dtEmit.Columns.Add("uf")
            dtEmit.Columns.Add("cnae")

            With strDados.strEmit
                dtEmit.Rows.Add(.sAmbiente, .sCnpj, .sCrt, .sRegime, .sIndIE, .sUf, .sCnae)
            End With

            dtPerfil.TableName = "perfil"
            dtPerfil.Columns.Add("uf")
            dtPerfil.Columns.Add("cfop")
            dtPerfil.Columns.Add("caracTrib")
            dtPerfil.Columns("caracTrib").DataType = GetType(Integer)
            dtPerfil.Columns.Add("finalidade")
            dtPerfil.Columns("finalidade").DataType = GetType(Integer)
            dtPerfil.Columns.Add("simplesN")
            dtPerfil.Columns.Add("origem")

            With strDados.strPerfil
                dtPerfil.Rows.Add(.sUf, .sCFOP, .sCaractrib, .sFinalidade, .sSimples, .sOrigem)
            End With

            dtProd.TableName = "produtos"
            dtProd.Columns.Add("codigo")
            dtProd.Columns.Add("codInterno")
            dtProd.Columns.Add("descricao")

            ' A Nothing product list fails here on Count. An empty list still yields a valid empty
            ' "produtos" array.
            For iProd As Integer = 0 To strDados.strProd.Count - 1
                With strDados.strProd(iProd)
                    dtProd.Rows.Add(.sCodigo, .sCodInterno, .sDescricao)
                End With
            Next

            sbAux.AppendLine("{")

            sJson = String.Empty
            ' The trailing comma separates the emit object from the "perfil" key that follows.
            sJson = sJson & Auxiliares.Publicas.objAUX.MontaJson(dtEmit.Rows(0), False) & ","
            sbAux.Append("""emit"":")
            sbAux.AppendLine(sJson)

            sJson = String.Empty
            ' These two columns are dropped so their keys are not duplicated by the array versions
            ' in sEmit and sPerfil, which are appended below.
            dtPerfil.Columns.Remove("uf")
            dtPerfil.Columns.Remove("caracTrib")
            sJson = sJson & Auxiliares.Publicas.objAUX.MontaJson(dtPerfil.Rows(0), False)
            ' Turns the closing brace into a comma so the perfil object stays open. For example
            ' {"cfop":"5102",...} becomes {"cfop":"5102",..., after which "uf":["SP"],
            ' "caracTrib":[8] and the closing "}," are appended.
            sJson = sJson.Replace("}", ",")

            sbAux.Append("""perfil"":")
            sbAux.AppendLine(sJson)
            sbAux.AppendLine(sEmit & ",")
            sbAux.AppendLine(sPerfil)

            sbAux.AppendLine("},")

            sJson = String.Empty
            sbAux.Append("""produtos"":       [")

            For iCont As Integer = 0 To dtProd.Rows.Count - 1
                ' A comma is added only before the second and later products, so two rows give
                ' {...},{...} with no trailing comma.
                If sJson <> String.Empty Then
                    sJson = sJson & ","
                End If
                sJson = sJson & Auxiliares.Publicas.objAUX.MontaJson(dtProd.Rows(iCont), False)

            Next

            sbAux.AppendLine(sJson)

            sbAux.AppendLine("]")
            sbAux.AppendLine("}")

            ' The company billing date names the log file, and the True argument makes ExecutaApi
            ' always log, even when it throws.
            Comunicar = ExecutaApi(Wtela, Obj.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), sbAux, sbRetorno, strDados, "POST", True)

            If Comunicar = True Then
                sJson = sbRetorno.ToString
                dsRetorno = Auxiliares.Publicas.objAUX.DatasetJson(sJson)

                If dsRetorno.Tables.Count > 0 Then
                    ' Every condition is checked in order with AndAlso, so a missing table, row or
                    ' column yields False instead of an exception. A non-numeric PRODRET still
                    ' throws in Convert.ToInt32.
                    If dsRetorno.Tables.IndexOf("CABECALHO") >= 0 AndAlso
                       dsRetorno.Tables("CABECALHO").Rows.Count > 0 AndAlso
                       dsRetorno.Tables("CABECALHO").Columns.IndexOf("PRODRET") >= 0 AndAlso
                       Convert.ToInt32(dsRetorno.Tables("CABECALHO").Rows(0).Item("PRODRET")) > 0 Then
                        Comunicar = True
                    Else
                        Comunicar = False
                    End If
                Else
                    Comunicar = False
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro Comunicar" & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Dados is a structure passed ByVal, so the defaults filled in below change only this local
    ''' copy, never the caller's values.
    ''' </summary>
    Private Shared Function ExecutaApi(ByVal wTela As IWin32Window, ByVal sData As String, ByVal sbComando As StringBuilder, ByRef sbRetorno As StringBuilder, ByVal strApi As Dados, ByVal sMetodo As String, Optional bLog As Boolean = False) As Boolean
        Dim Obj As New Auxiliares.Data
        Dim iContErro As Integer = 0

        Dim sUserAPi As New String(String.Empty)
        Dim sTls As String = New String(String.Empty)

        Dim iTls As Integer


        ExecutaApi = False
        sbRetorno = New StringBuilder

        Try
            ' A numeric setting selects the protocol: 0 Ssl3, 1 Tls, 2 Tls11, 3 Tls12. Any other
            ' number falls back to Tls, and non-numeric text uses 3. The assignment is
            ' process-wide through ServicePointManager.
            If Auxiliares.Publicas.objAUX.TestNumeroInt(sTls) = True Then
                iTls = CInt(sTls)
            Else
                iTls = 3
            End If
            Select Case iTls
                Case 0
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3
                Case 1
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
                Case 2
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11
                Case 3
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Case Else
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls
            End Select

            If strApi.sUrl Is Nothing OrElse strApi.sUrl = String.Empty Then
                strApi.sUrl = "http://consultatributos.com.br:8080/api/v3/public/SaneamentoGrades"
            End If
            If strApi.sUsuario Is Nothing OrElse strApi.sUsuario = String.Empty Then
                strApi.sUsuario = "<LOGIN_API>"
            End If
            If strApi.sSenha Is Nothing OrElse strApi.sSenha = String.Empty Then
                strApi.sSenha = "<SENHA_API>"
            End If
            If sMetodo = String.Empty Then
                sMetodo = "POST"
            End If

            ' Only WebException is retried. Attempts that fail raise iContErro to 1, 2, 3 with a
            ' 500 ms pause each time, and the fourth failure makes it 4, which is rethrown. That
            ' allows four attempts at most.
            Do While True
                Try
                    ' Cleared on each attempt so a partial reply from a failed try is not mixed
                    ' into the next one.
                    sbRetorno.Clear()
                    Using client As WebClient = New WebClient()
                        client.Headers(HttpRequestHeader.ContentType) = "application/json"
                        ' Credentials travel as custom "login" and "senha" request headers, not in
                        ' the body.
                        client.Headers("login") = strApi.sUsuario
                        client.Headers("senha") = strApi.sSenha

                        sbRetorno.Append(client.UploadString(strApi.sUrl, sMetodo, sbComando.ToString()))
                    End Using

                    ' A reply that TrataRetorno rejects still leaves the loop without retrying.
                    ' Only transport errors repeat.
                    ExecutaApi = TrataRetorno(sbRetorno, sbComando, strApi.sUrl)
                    Exit Do
                Catch ex2 As WebException
                    iContErro += 1
                    If iContErro > 3 Then
                        Throw ex2
                    End If
                    Threading.Thread.Sleep(500)
                End Try
            Loop

        Catch ex As System.Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro ExecutaApi" & vbNewLine & ex.Message)
        Finally
            ' Runs on success and on failure alike. After a failed upload sbRetorno is empty, so
            ' the log shows the request with a blank reply.
            If bLog = True Then
                GravaLog(sData, sbComando, sbRetorno, strApi.sUrl, sMetodo)
            End If
        End Try

    End Function

    ''' <summary>
    ''' sDscOperacao receives the URL from ExecutaApi. Each call appends one Envio/Retorno block to
    ''' the file for that date.
    ''' </summary>
    Private Shared Sub GravaLog(ByVal sData As String, ByVal sbComando As StringBuilder, ByVal sbRetorno As StringBuilder, ByVal sDscOperacao As String, ByVal sMetodo As String)
        Dim sw As StreamWriter = Nothing
        Dim sArquivo As String
        Dim Obj As New Auxiliares.Data

        Try
            ' With no date given, it falls back to the company billing date, so every call for the
            ' same date shares one file.
            If sData = String.Empty Then
                sArquivo = CurDir() & "\Calrelia\ArqEnvio." & Obj.ConvData(Obj.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), "T"c)
            Else
                sArquivo = CurDir() & "\Calrelia\ArqEnvio." & Obj.ConvData(sData, "T"c)
            End If

            If Directory.Exists(CurDir() & "\calrelia") = False Then
                Directory.CreateDirectory(CurDir() & "\calrelia")
            End If
            If File.Exists(sArquivo) = False Then
                sw = New StreamWriter(New FileStream(sArquivo, FileMode.Create))
                sw.Close()
                sw.Dispose()
            End If
            ' Append mode adds to earlier entries instead of replacing them.
            sw = New StreamWriter(New FileStream(sArquivo, FileMode.Append))
            sw.WriteLine("Envio: (" & sDscOperacao & "-" & sMetodo & ")")
            sw.WriteLine(sbComando.ToString())
            sw.WriteLine("")
            sw.WriteLine("Retorno:")
            sw.WriteLine(sbRetorno.ToString)
            sw.WriteLine("")
            sw.Close()
            Return
        Catch ex As System.Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro GravaLog" & vbNewLine & ex.Message)
        Finally
            ' Covers the case where a write throws before the explicit Close. Closing an already
            ' closed writer again does no harm.
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A reply is accepted when it is non-empty and does not contain "OPERAÇÃO NÃO REALIZADA" in
    ''' any letter case. An empty reply returns False.
    ''' </summary>
    Private Shared Function TrataRetorno(ByVal sbRetorno As StringBuilder, ByVal sbComando As StringBuilder, ByVal sUrl As String) As Boolean
        Dim sResult As New String(String.Empty)
        Dim Obj As New Auxiliares.Data
        Dim sw As StreamWriter = Nothing

        Try
            TrataRetorno = False

            If sbRetorno.ToString <> String.Empty Then

                If sbRetorno.ToString.ToUpper.IndexOf("OPERAÇÃO NÃO REALIZADA") < 0 Then
                    TrataRetorno = True
                Else
                    ' The "<html>" check is case-sensitive. A matching rejected reply is saved to
                    ' retorno.html, replacing the previous one, while the function still returns
                    ' False.
                    If sbRetorno.ToString.IndexOf("<html>") >= 0 Then

                        If Directory.Exists(CurDir() & "\CALRELIA\") = False Then
                            Directory.CreateDirectory(CurDir() & "\CALRELIA\")
                        End If

                        If File.Exists(CurDir() & "\CALRELIA\retorno.html") = True Then
                            File.Delete(CurDir() & "\CALRELIA\retorno.html")
                        End If

                        sw = New StreamWriter(New FileStream(CurDir() & "\CALRELIA\retorno.html", FileMode.Create))

                        sw.WriteLine(sbRetorno.ToString)
                        sw.Close()
                    End If
                End If

            End If
        Catch ex As System.Threading.ThreadAbortException
            Throw ex
        Catch ex As Exception
            Throw New Exception("Erro TrataRetorno" & vbNewLine & ex.Message)
        Finally
            If sw IsNot Nothing Then
                sw.Dispose()
            End If
        End Try
    End Function
End Class
