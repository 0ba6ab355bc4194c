' Runs fiscal-device operations through a modal FormSat and stores the device's return in the
' database. Most public entry points clear the shared fields with IniciarVariaveis, stage their
' inputs and the owner window, and call Executar, which copies that state into a new FormSat,
' shows it, and copies the flags and RetornoSat back. CancelaCupomAtual drives its own FormSat
' instance without touching the shared fields, and logs both structures as compact XML built by
' Gerar and LimpaXML through GravaLog. GravaSatBanco writes a RetornoSat and VendaSat pair to the
' database, retrying on deadlock or when the user asks. Because the staging fields are Shared, an
' entry point's inputs replace the previous call's, so operations must run one at a time.
Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports ClassSAT.SAT
Imports Conexao
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas

Public Class SAT

    ''' <summary>
    ''' Operation selector handed to FormSat._eTipoOpe; GerarVenda shares EnviarDadosVenda's
    ''' underlying value, so the form receives the same number for both names.
    ''' </summary>
    Public Enum TipoSat
        AtivarSAT
        BloquearSAT
        ConsultarSAT
        DesbloquearSAT
        ExtrairLogs
        AssociarAssinatura
        ConsultarStatusOperacional
        ReimprimirComprovante
        AtualizarSoftwareSAT
        TesteFimAFim
        CancelarUltimaVenda
        EnviarDadosVenda
        TextoSangria
        TextoLivre
        AcionarGaveta
        ' The checkout (004) names the sale's sending so.
        GerarVenda = EnviarDadosVenda
    End Enum

    ''' <summary>
    ''' Operations run by GenericoOutras with their own forms, outside Executar and FormSat.
    ''' </summary>
    Public Enum TipoSatOutras
        ExportarXMLs
    End Enum

    ''' <summary>
    ''' The payment amount is carried twice, as text in sValorPgt and as Decimal in dValor; nothing
    ''' in this class keeps them in step.
    ''' </summary>
    Public Structure PagamentoSat
        Public sFormaPgt As String
        Public sValorPgt As String
        Public sAdmC As String
        Public dValor As Decimal
    End Structure

    Public Structure ImpressoraSat
        Public sPorta As String ' saida / entrada Physical Port
        Public sPortaCfg As String ' entrada Port Configuration String
        Public sTerminal As String ' entrada
    End Structure

    Public Structure ProdutoSat
        Public sCodPrd As String
        Public sCfop As String
        Public sDscPrd As String
        Public sNcm As String
        Public sSeq As String
        Public sIcms As String 'Código para Isento ser ICMS Zero
        Public sIndRegra As String
        Public sCodSitIcms As String
        Public sCodCofins As String
        Public sPerCofins As String
        Public sCodPis As String
        Public sPerPis As String
        Public sOrigemIcms As String

        Public sQtd As String
        Public sVlrUnitario As String
        Public sDesconto As String
        Public svItem As String 'Total Valor do Item Multiplicado Qtd
        Public sUnidade As String

        Public sModBc As String 'Modalidade de Base de Cálculo
        Public sCest As String
        Public sLeiImposto As String
    End Structure

    ''' <summary>
    ''' Serves as input (the sale to cancel) and as output copied back from FormSat; GravaSatBanco
    ''' reads the key, numbers, model and CPF/CNPJ from it, while the protocol is stored as DBNull
    ''' and sNrProtocolo is not used there.
    ''' </summary>
    Public Structure RetornoSat
        Public sCdCnpjCpf As String
        Public sChAcesso As String
        Public sData As String
        Public sNrModelo As String
        Public sNrNum As String
        Public sNrNumCancel As String
        Public sNrProtocolo As String

        Public sMsgRet As String 'Retorno do metodo
        Public sMsgRetTexto As String 'Retorno em sintaxe brasileira
        Public sMsgImp As String            'Retorno da Impressão
    End Structure

    ''' <summary>
    ''' sStReg selects the SQL that StringConexao.UpdateCfe builds in GravaSatBanco, and which key
    ''' parameter is bound there.
    ''' </summary>
    Public Structure VendaSat
        Public sNroVda As String
        Public sDtaVda As String
        Public sDtaCancel As String
        Public sAcrDesc As String   'D$
        Public sValorAcrDesc As String
        Public sCnpj As String
        Public sNome As String
        Public sNrSerie As String
        Public sInfo As String
        Public sValorLei12741 As String 'Este campo a partir de 02.09.2013
        Public sStReg As String 'C=Cancelada, E=Emitida, I=Iniciada, V=? SAT
        Public lsMsgPromocional As List(Of String) 'Mensagem promocional sera gravada no SAT
    End Structure

    ''' <summary>
    ''' Describes one grid column: field name, header text, width in Tamanho and whether it shows a
    ''' check box.
    ''' </summary>
    Public Class clsColumnsVisible
        Public Nome As String
        Public HeaderText As String
        Public Tamanho As Integer
        Public bCheckBox As Boolean

        Public Sub New(ByVal pNome As String, ByVal pHeaderText As String, ByVal pTamanho As Integer, ByVal pCheckBox As Boolean)
            Nome = pNome
            HeaderText = pHeaderText
            Tamanho = pTamanho
            bCheckBox = pCheckBox
        End Sub

    End Class

    ''' <summary>
    ''' Tax data for one sale item, matched to the item through nItem.
    ''' </summary>
    Public Class clsImpostos
        Public nItem As Integer
        Public Origem As String
        Public CST As String
        Public CEST As String
        Public sCodTributacao As String
        Public pICMS As Decimal
        Public PISCST As String
        Public pPIS As Decimal
        Public COFINSCST As String
        Public pCOFINS As Decimal

        ''' <summary>
        ''' Parameterless constructor keeps the class creatable by XmlSerializer and object
        ''' initializers; the other constructor fills every field at once.
        ''' </summary>
        Public Sub New()

        End Sub


        Public Sub New(ByVal pnItem As Integer,
                       ByVal pOrigem As String,
                       ByVal pCST As String,
                       ByVal pCEST As String,
                       ByVal psCodTributacao As String,
                       ByVal ppICMS As Decimal,
                       ByVal pPISCST As String,
                       ByVal ppPIS As Decimal,
                       ByVal pCOFINSCST As String,
                       ByVal ppCOFINS As Decimal)

            nItem = pnItem
            Origem = pOrigem
            CST = pCST
            CEST = pCEST
            sCodTributacao = psCodTributacao
            pICMS = ppICMS
            PISCST = pPISCST
            pPIS = ppPIS
            COFINSCST = pCOFINSCST
            pCOFINS = ppCOFINS
        End Sub


    End Class


    ''' <summary>
    ''' Staging fields filled by the entry points and copied into FormSat by Executar.
    ''' </summary>
    Private Shared _strImpr As ImpressoraSat
    Private Shared _strPgt As List(Of PagamentoSat)
    Private Shared _strProduto As List(Of ProdutoSat)
    Private Shared _strVenda As VendaSat
    ''' <summary>
    ''' Public so callers can read the device's return after Executar copies it back from the form.
    ''' </summary>
    Public Shared _strRetorno As RetornoSat

    ''' <summary>
    ''' Owner window for FormSat and for the retry prompt in GravaSatBanco; IniciarVariaveis does
    ''' not clear it.
    ''' </summary>
    Private Shared _wMe As System.Windows.Forms.IWin32Window = Nothing

    Private Shared _aTexto As String() = Nothing
    ''' <summary>
    ''' Result flags copied from the form in Executar; IniciarVariaveis resets _bImprimiu and
    ''' _bRealizou but not _bEmitiuSAT, which keeps its last value until the next Executar.
    ''' </summary>
    Public Shared _bImprimiu As Boolean = False
    Public Shared _bRealizou As Boolean = False
    Public Shared _bEmitiuSAT As Boolean = False

    ''' <summary>
    ''' Builds a new FormSat from the staged fields, shows it modally, and returns the form's
    ''' _bRealizou; the results are read in Finally, so they are copied back even when ShowDialog
    ''' throws.
    ''' </summary>
    Private Shared Function Executar(ByVal eFuncao As TipoSat) As Boolean
        Dim bRealizou As Boolean = False

        Dim oFormSat As FormSat = Nothing

        Try

            oFormSat = New FormSat

            oFormSat._strImpressora = _strImpr
            oFormSat._eTipoOpe = eFuncao
            oFormSat._sTextoLivre = _aTexto
            oFormSat._strPgt = _strPgt
            oFormSat._strProduto = _strProduto
            oFormSat._strRetornoSat = _strRetorno
            oFormSat._strVenda = _strVenda
            oFormSat.ShowDialog(_wMe)

        Catch ex As Exception

            ' Only the inner message text is kept in the wrapped exception; Finally still runs
            ' before it propagates.
            Throw New Exception("Erro SAT-Executar" & vbNewLine & ex.Message)

        Finally
            If Not (oFormSat Is Nothing) Then
                _bImprimiu = oFormSat._bImprimiu
                _bRealizou = oFormSat._bRealizou
                _strRetorno = oFormSat._strRetornoSat
                _bEmitiuSAT = oFormSat._bEmitiuSAT

                bRealizou = _bRealizou

                oFormSat.Dispose()
                oFormSat.Refresh()
                oFormSat = Nothing
            End If
        End Try

        Return bRealizou

    End Function

    ''' <summary>
    ''' Serializes any XmlSerializer-compatible value to one compact line of XML for logging; any
    ''' failure, including a type XmlSerializer rejects, yields String.Empty, which callers test
    ''' before appending.
    ''' </summary>
    Public Shared Function Gerar(Of T)(ByVal objeto As T) As String
        Dim doc As XElement = Nothing
        Try
            Dim objXmlSerializer = New XmlSerializer(GetType(T))
            Using stream = New MemoryStream()
                Using str = New StreamReader(stream, Encoding.UTF8)
                    objXmlSerializer.Serialize(stream, objeto)
                    ' Rewinds the stream so the reader, created before serialization, reads the
                    ' XML from its start.
                    stream.Position = 0
                    doc = XElement.Load(str)
                    ' Namespace declarations such as xmlns:xsi have local names "xsi" and "xsd",
                    ' so this drops them and keeps the root tag short.
                    doc.Attributes() _
                        .Where(Function(x) x.Name.LocalName.Equals("xsi") OrElse x.Name.LocalName.Equals("xsd")) _
                        .Remove()
                End Using
            End Using
        Catch
            doc = Nothing
        End Try

        If doc IsNot Nothing Then
            Return LimpaXML(doc.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Loops until sContinua becomes "S": success sets it, a deadlock sets "A" to retry without
    ''' asking, and any other failure leaves "N" so the user chooses between retrying and giving up
    ''' with False.
    ''' </summary>
    Public Shared Function GravaSatBanco(ByVal strCfe As RetornoSat, ByVal strVenda As VendaSat) As Boolean
        Dim objWork As New GenericCommand
        Dim objADO As New ADOSeven.GenericSql
        Dim objServer As New Util.Server
        ' Nothing converts to False for a Boolean, so the result is False until a command
        ' succeeds.
        Dim bRtn As Boolean = Nothing
        Dim ex As Exception = Nothing
        Dim sContinua As String = "N"

        Dim sCodValidador As String = ""

        objLogERR.LogSimples(">> GravaSatBanco")

        Do While sContinua <> "S"

            Try

                sContinua = "N"

                ' Each attempt re-checks the local database connection before building the
                ' command; a False result becomes an ordinary failure that reaches the retry
                ' prompt.
                If Not VerDadosInicial(Nothing, objServer, objWork.Connection, False, False, sCodLoja) Then
                    Throw New Exception("Sem Conexão Com a Base de Dados Local, Verifique !")
                End If

                ex = Nothing

                objWork.CommandText = StringConexao.UpdateCfe(strVenda.sStReg)

                ' Nothing becomes "" so the Length and Trim calls below do not throw.
                strCfe.sChAcesso = If(strCfe.sChAcesso, "")
                strCfe.sNrNumCancel = If(strCfe.sNrNumCancel, "")

                ' The validator code is the 9 characters starting at index 25 of the access key;
                ' with a 44-character key that is indexes 25 to 33. Keys below the length check
                ' leave it "".
                If strCfe.sChAcesso.Length >= 33 Then
                    sCodValidador = strCfe.sChAcesso.Substring(25, 9)
                End If

                With objWork.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@DTAHRAVENDA", strVenda.sDtaVda)
                    .AddWithValue("@NROVENDA", strVenda.sNroVda)

                    ' A value is written to @VLRDESC only for "D$"; any other code stores 0, and
                    ' text that CDec cannot convert throws and goes to the retry prompt.
                    If strVenda.sAcrDesc = "D$" Then
                        .AddWithValue("@VLRDESC", CDec(strVenda.sValorAcrDesc))
                    Else
                        .AddWithValue("@VLRDESC", 0)
                    End If

                    .AddWithValue("@NROSERIE", strVenda.sNrSerie)
                    .AddWithValue("@NROMODELO", strCfe.sNrModelo)
                    .AddWithValue("@NROCONTROLE", strCfe.sNrNum)
                    .AddWithValue("@NROPROTOCOLO", DBNull.Value)
                    ' Nothing, empty or blank CPF/CNPJ is stored as DBNull.
                    .AddWithValue("@NROCNPJCPF", IIf(strCfe.sCdCnpjCpf Is Nothing OrElse strCfe.sCdCnpjCpf.ToString.Trim = String.Empty, DBNull.Value, strCfe.sCdCnpjCpf))
                    .AddWithValue("@STSCFEC", strVenda.sStReg)

                    ' A cancellation number forces the status to "C" and clears _bRealizou. The
                    ' command text and @STSCFEC were already built from the previous status, and
                    ' strVenda is a ByVal copy, so only this method's later steps and retries see
                    ' the change.
                    If strCfe.sNrNumCancel.Trim <> String.Empty Then
                        .AddWithValue("@NROCANCELAMENTO", strCfe.sNrNumCancel)
                        If strVenda.sStReg <> "C" Then
                            strVenda.sStReg = "C"
                            _bRealizou = False
                        End If
                    Else
                        .AddWithValue("@NROCANCELAMENTO", DBNull.Value)
                    End If

                    ' A cancelled record binds the key as @KEYCANCELAMENTO, any other as
                    ' @KEYACESSO.
                    If strVenda.sStReg = "C" Then
                        .AddWithValue("@KEYCANCELAMENTO", strCfe.sChAcesso)
                    Else
                        .AddWithValue("@KEYACESSO", strCfe.sChAcesso)
                    End If


                    .AddWithValue("@NROFABRICACAO", sCodValidador)
                End With

                bRtn = objADO.GenericExecSqlNonQuery(objWork, False, False, True)

                If bRtn Then
                    sContinua = "S"
                End If

            Catch sqlex As System.Data.SqlClient.SqlException
                bRtn = False
                ex = sqlex
                ' 1205 is SQL Server's deadlock-victim error; after a one-second pause and pumping
                ' UI messages the loop retries without asking, for as long as deadlocks repeat.
                If sqlex.Number = 1205 Then
                    Threading.Thread.Sleep(1000)
                    System.Windows.Forms.Application.DoEvents()
                    sContinua = "A"
                End If
            Catch e As Exception
                bRtn = False
                ex = e
            End Try

            ' Errors go to the simple log and to an occurrence record stamped with the company
            ' billing date; a failure while logging is swallowed so it cannot replace the database
            ' error.
            If Not ex Is Nothing Then
                Try
                    objLogERR.LogSimples(vbTab & ex.ToString)
                    Util.Registra_Ocor(strVenda.sNroVda & vbNewLine & ex.ToString, objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", strVenda.sNroVda, "ADMIN", objWork.Connection)
                Catch eLog As Exception
                End Try
            End If

            ' Also reached when the command returns False without an exception, in which case the
            ' prompt shows no error text.
            If sContinua = "N" Then
                If MessageBox.Show(_wMe, "(SAT) Erro ao Gravar Informações na Base de Dados !" & vbNewLine & If(ex IsNot Nothing, ex.Message & vbNewLine, "") & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question,
                    MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    sContinua = "S"
                End If
            End If

        Loop

        objLogERR.LogSimples("<< GravaSatBanco: " & bRtn.ToString)

        If bRtn Then
            ex = Nothing
        End If

        Return bRtn
    End Function

    ''' <summary>
    ''' Resets the staging fields and result flags before an entry point stages new inputs; _wMe and
    ''' _bEmitiuSAT are left as they were.
    ''' </summary>
    Private Shared Sub IniciarVariaveis()
        _strImpr = Nothing
        _strPgt = Nothing
        _strProduto = Nothing
        _strRetorno = Nothing
        _strVenda = Nothing

        _aTexto = Nothing

        _bImprimiu = False
        _bRealizou = False
    End Sub

    ''' <summary>
    ''' Compacts indented XML. Newline, tab and carriage-return characters are removed first, then
    ''' runs of 2 to 18 spaces between "&gt;" and "&lt;" collapse to "&gt;&lt;". Example:
    ''' "&lt;a&gt;\r\n  &lt;b&gt;" becomes "&lt;a&gt;  &lt;b&gt;", then "&lt;a&gt;&lt;b&gt;". These
    ''' sequences are removed inside element text as well.
    ''' </summary>
    Private Shared Function LimpaXML(ByVal xml As String) As String

        ' Indentation from XElement.ToString comes in even widths, which is why only even space
        ' runs are listed.
        Dim aReplace As String() = {Chr(10), Chr(9), Chr(13), ">  <", ">    <", ">      <", ">        <", ">          <", ">            <", ">              <", ">                <", ">                  <"}
        Dim sXml As String = xml.Trim

        For i As Integer = 0 To aReplace.Length - 1
            Do While sXml.Contains(aReplace(i))
                ' Entries holding ">" are gaps between tags and become "><"; the control
                ' characters are deleted.
                If aReplace(i).IndexOf(">"c) <> -1 Then
                    sXml = sXml.Replace(aReplace(i), "><")
                Else
                    sXml = sXml.Replace(aReplace(i), "")
                End If
            Loop
        Next i

        Return sXml

    End Function

#Region " Funções SAT "

    ''' <summary>
    ''' Unlike the other entry points, errors are swallowed here and reported only as a False
    ''' result.
    ''' </summary>
    Public Shared Function AbrirGaveta(ByVal wMe As System.Windows.Forms.IWin32Window, ByVal strImpressora As ImpressoraSat) As Boolean
        Dim bRealizou As Boolean = False

        Try
            IniciarVariaveis()

            _wMe = wMe
            _strImpr = strImpressora

            bRealizou = Executar(TipoSat.AcionarGaveta)

        Catch ex As Exception

        End Try

        Return bRealizou
    End Function

    ''' <summary>
    ''' Cancels the sale described by strVdaSAT and strSAT through a dedicated FormSat without
    ''' touching the shared fields or flags, and always writes the log as a "0&lt;date&gt;.ERR"
    ''' file, whether the cancellation succeeded or threw.
    ''' </summary>
    Public Shared Function CancelaCupomAtual(oTela As IWin32Window, sChamada As String, strImpressora As ImpressoraSat, strVdaSAT As VendaSat, strSAT As RetornoSat) As Boolean
        Dim obj_Formu As FormSat = Nothing
        Dim sbMsg As New StringBuilder
        Dim bExecutou As Boolean = False

        sbMsg.Clear()
        obj_Formu = Nothing

        Try

            obj_Formu = New FormSat

            Dim bRtn As Boolean
            Dim strRet As String = ""
            Dim strRetornoSat As RetornoSat

            bRtn = False

            sbMsg.AppendLine(Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " >> CancelaCupomAtual (" & sChamada & "): Emitiu SAT, mas com algum ERRO pos Emissao")

            ' Marks the local copy as cancelled before serializing, so the log shows status "C";
            ' the caller's structure is a ByVal copy and is unchanged.
            strVdaSAT.sStReg = "C"

            strRet = SAT.Gerar(Of VendaSat)(strVdaSAT)
            If strRet <> String.Empty Then
                sbMsg.AppendLine(vbTab & ">> strVdaSAT: " & strRet)
            End If

            strRet = SAT.Gerar(Of RetornoSat)(strSAT)
            If strRet <> String.Empty Then
                sbMsg.AppendLine(vbTab & ">> strSAT: " & strRet)
            End If

            sbMsg.AppendLine(vbTab & ">> CancelaCupom")

            obj_Formu._strImpressora = strImpressora
            obj_Formu._eTipoOpe = TipoSat.CancelarUltimaVenda
            obj_Formu._sTextoLivre = Nothing
            obj_Formu._strPgt = Nothing
            obj_Formu._strProduto = Nothing
            obj_Formu._strRetornoSat = strSAT
            obj_Formu._strVenda = strVdaSAT

            With obj_Formu
                .ShowDialog(oTela)

                bRtn = ._bRealizou
                strRetornoSat = ._strRetornoSat
            End With

            ' On failure the device's three return messages are logged for diagnosis.
            If Not bRtn Then
                sbMsg.AppendLine(vbTab & vbTab & "<< Erro: " & vbNewLine &
                                 vbTab & vbTab & vbTab & "MsgRet     : " & strRetornoSat.sMsgRet & vbNewLine &
                                 vbTab & vbTab & vbTab & "MsgRetTexto: " & strRetornoSat.sMsgRetTexto & vbNewLine &
                                 vbTab & vbTab & vbTab & "MsgImp     : " & strRetornoSat.sMsgImp & vbNewLine
                                 )
            Else
                strVdaSAT.sStReg = "C"
                sbMsg.AppendLine(vbTab & "<< CancelaCupom: ok")
                bExecutou = True
            End If

        Catch ex As Exception
            sbMsg.AppendLine(vbTab & "Exception: " & ex.ToString)
        Finally
            If sbMsg.ToString <> String.Empty Then
                sbMsg.AppendLine(Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " << CancelaCupomAtual: " & If(bExecutou, "True", "False"))
                SAT.GravaLog(sbMsg, "ERR")
            End If

            If Not (obj_Formu Is Nothing) Then
                obj_Formu.Dispose()
                obj_Formu.Refresh()
                obj_Formu = Nothing
            End If
        End Try

        Return bExecutou
    End Function

    ''' <summary>
    ''' Queries the device through the form; errors are rethrown wrapped with the operation name.
    ''' </summary>
    Public Shared Function ConsultarSAT(ByVal wMe As System.Windows.Forms.IWin32Window, ByVal strImpressora As ImpressoraSat, ByVal strVenda As VendaSat) As Boolean
        Dim bRealizou As Boolean = False

        Try
            IniciarVariaveis()

            _wMe = wMe
            _strImpr = strImpressora
            _strVenda = strVenda

            bRealizou = Executar(TipoSat.ConsultarSAT)

        Catch ex As Exception
            Throw New Exception("Erro SAT-ConsultarSAT" & vbNewLine & ex.Message)
        End Try

        Return bRealizou
    End Function

    ''' <summary>
    ''' Prints the lines in sTexto as a cash-withdrawal text.
    ''' </summary>
    Public Shared Function Sangria(ByVal wMe As Windows.Forms.IWin32Window, ByVal strImpressora As ImpressoraSat,
                                    ByVal sTexto As String()) As Boolean
        Dim bRealizou As Boolean = False

        Try
            IniciarVariaveis()

            _wMe = wMe
            _strImpr = strImpressora
            _aTexto = sTexto


            bRealizou = Executar(TipoSat.TextoSangria)

        Catch ex As Exception

            Throw New Exception("Erro SAT-Sangria" & vbNewLine & ex.Message)

        End Try

        Return bRealizou
    End Function

    ''' <summary>
    ''' Prints the lines in sTexto as free text.
    ''' </summary>
    Public Shared Function TextoLivre(ByVal wMe As Windows.Forms.IWin32Window, ByVal strImpressora As ImpressoraSat,
                                    ByVal sTexto As String()) As Boolean
        Dim bRealizou As Boolean = False

        Try
            IniciarVariaveis()

            _wMe = wMe
            _strImpr = strImpressora
            _aTexto = sTexto

            bRealizou = Executar(TipoSat.TextoLivre)

        Catch ex As Exception

            Throw New Exception("Erro SAT-TextoLivre" & vbNewLine & ex.Message)

        End Try

        Return bRealizou
    End Function

    ''' <summary>
    ''' Stages every input at once for any TipoSat, such as sending a sale with products and
    ''' payments, or an operation that needs a previous RetornoSat.
    ''' </summary>
    Public Shared Function Generico(ByVal wMe As Windows.Forms.IWin32Window, ByVal eTipo As TipoSat, ByVal strImpressora As ImpressoraSat,
                                    ByVal strPgt As List(Of PagamentoSat), ByVal strProduto As List(Of ProdutoSat),
                                    ByVal strVenda As VendaSat, ByVal sTexto As String(), ByVal strRetorno As RetornoSat) As Boolean
        Dim bRealizou As Boolean = False

        Try
            IniciarVariaveis()

            _wMe = wMe
            _strImpr = strImpressora
            _strPgt = strPgt
            _strProduto = strProduto
            _strRetorno = strRetorno
            _strVenda = strVenda
            _aTexto = sTexto

            bRealizou = Executar(eTipo)

        Catch ex As Exception

            Throw New Exception("Erro SAT-Generico" & vbNewLine & ex.Message)

        End Try

        Return bRealizou
    End Function

#End Region

#Region " Outras funções SAT "

    ''' <summary>
    ''' The result stays False on every path, so callers learn of success only from the absence of
    ''' an exception.
    ''' </summary>
    Public Shared Function GenericoOutras(ByVal wMe As System.Windows.Forms.IWin32Window, ByVal eTipo As TipoSatOutras) As Boolean
        Dim bRealizou As Boolean = False

        Try

            IniciarVariaveis()

            _wMe = wMe

            Select Case eTipo

                Case TipoSatOutras.ExportarXMLs

                    Using frmSatExportarXml As New FormSatExportarXMLs
                        frmSatExportarXml.ShowDialog(wMe)
                    End Using

                Case Else
                    ' Rethrown below, so the message reads "Erro SAT-GenericoOutras: " followed by
                    ' this text.
                    Throw New Exception("Função não Desenvolvida: " & eTipo.ToString)

            End Select

        Catch ex As Exception
            Throw New Exception("Erro SAT-GenericoOutras: " & vbNewLine & ex.Message)
        End Try

        Return bRealizou
    End Function

#End Region

#Region " Log "

    ''' <summary>
    ''' Appends the text to a daily file under LOGSAT in the process's current directory. The name
    ''' is "0", the date from objDATA.DToS and the terminal padded on the left with "0" to three
    ''' characters, so terminal "7" ends in ".007". An empty or Nothing log counts as success, while
    ''' an I/O failure returns False.
    ''' </summary>
    Public Shared Function GravaLog(sbLog As StringBuilder, sTerminal As String) As Boolean
        Dim bRtn As Boolean
        Dim swLog As StreamWriter = Nothing
        Dim strNomeArqLog As String = New String(String.Empty)
        Dim strDir As String = New String(String.Empty)

        bRtn = False

        Try

            If Not sbLog Is Nothing AndAlso Not String.IsNullOrEmpty(sbLog.ToString) Then

                strNomeArqLog = "0" & objDATA.DToS(System.DateTime.Now) & "." & objSTR.PadL(sTerminal, 3, "0"c)
                strDir = CurDir() & "\LOGSAT\"

                If Not Directory.Exists(strDir) Then
                    Directory.CreateDirectory(strDir)
                End If

                If Not File.Exists(strDir & strNomeArqLog) Then
                    Dim fs As FileStream = New FileStream(strDir & strNomeArqLog, FileMode.Create)
                    fs.Close()
                    fs.Dispose()
                End If

                ' Opened in Append mode and written with Encoding.Default, the system's active
                ' code page.
                swLog = New StreamWriter(New FileStream(strDir & strNomeArqLog, System.IO.FileMode.Append, System.IO.FileAccess.Write), System.Text.Encoding.Default)
                swLog.WriteLine(sbLog.ToString)

                swLog.Close()
                swLog.Dispose()


                bRtn = True

            Else
                bRtn = True
            End If

        Catch ex As Exception
            bRtn = False
        Finally
            If Not swLog Is Nothing Then
                swLog.Close()
                swLog.Dispose()
            End If
        End Try

        Return bRtn
    End Function

#End Region

End Class
