' Supports Nota's electronic invoice (NFe) handling with five independent routines: a status
' update run through ExecuteSQL, a pass that fills unset Db_Nota fields with a caller-supplied
' default, a check of a local authorization file against the current store and company, a
' key-based XML download routed to the Invoicy integration, and a lookup of an item's tax
' situation code. The routines do not call one another. They share only class-level and global
' values such as _exResult, ProPublicas and Auxiliares.Publicas.drEmpresa. Most failures are
' rethrown with the routine name prefixed, while DownLoadXMLNFe shows them in a message box and
' returns False.
Imports System.IO
Imports ClassNota.NFeSefaz
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports Almevik
Imports System.ServiceModel
Imports Conexao.GenericConexao
Imports System.Text
Imports ConversorFuncoes
Imports System.Xml.Serialization

Partial Public Class Nota

#Region "Update"

    ''' <summary>
    ''' Binds store, NFe number, status, series, model and the current system user to the command
    ''' from ClassComando.AtualizaNfe and runs it on the given connection object and connection
    ''' type. The result is ExecuteSQL's return value, but if _exResult is set after the call, that
    ''' error is thrown instead, so a recorded database failure reaches the caller as an exception
    ''' rather than as False.
    ''' </summary>
    Friend Shared Function UpdateNfe(sCodLoja As String, sNroSerie As String, sNroModelo As String, sNroNfe As String, Optional sStsNfe As String = "", Optional oConexao As Object = Nothing, Optional eOnline As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.Local) As Boolean
        Dim Sql As New Conexao.GenericCommand
        Dim bRet As Boolean

        Const NOME_FUNCAO As String = "UpdateNfe"

        bRet = False
        Try
            Sql.Connection = oConexao
            Sql.CommandText = ClassComando.AtualizaNfe()
            With Sql.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@NRONFE", sNroNfe)
                .AddWithValue("@STSNFE", sStsNfe)
                .AddWithValue("@NROSERIE", sNroSerie)
                .AddWithValue("@NROMODELO", sNroModelo)
                .AddWithValue("@CODUSUARIOSISTEMA", ProPublicas.sUser)
                bRet = ExecuteSQL(Sql, eOnline)

                ' _exResult is a class-level field read right after ExecuteSQL, so it must be
                ' checked before any other call that could change it.
                If _exResult IsNot Nothing Then
                    Throw _exResult
                End If
            End With
        Catch ex As Exception
            ' Only the message text survives the rewrap, as "Erro UpdateNfe" plus the inner
            ' message; the original exception type and stack trace are not attached.
            Throw New Exception("Erro " & NOME_FUNCAO & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

#End Region


#Region "Metodos Privados"

    ''' <summary>
    ''' Each listed field that is Nothing receives oDefault, and fields already holding any value,
    ''' including an empty string, are left as they are. The note is passed ByRef so the assignments
    ''' reach the caller even if Db_Nota is a structure. Because oDefault is an Object, each
    ''' assignment converts it at run time, and a conversion failure is rethrown as "Erro
    ''' VerificaNota".
    ''' </summary>
    Private Shared Sub VerificaNota(ByRef strnota As Db_Nota, ByRef oDefault As Object)


        Try



            If strnota.sCdMaq Is Nothing Then
                strnota.sCdMaq = oDefault
            End If

            If strnota.sCdUf Is Nothing Then
                strnota.sCdUf = oDefault
            End If

            If strnota.sChacesso Is Nothing Then
                strnota.sChacesso = oDefault
            End If

            If strnota.sCodFab Is Nothing Then
                strnota.sCodFab = oDefault
            End If

            If strnota.sCodFrete Is Nothing Then
                strnota.sCodFrete = oDefault
            End If

            If strnota.sCodRetorno Is Nothing Then
                strnota.sCodRetorno = oDefault
            End If

            If strnota.sCodTrFrete Is Nothing Then
                strnota.sCodTrFrete = oDefault
            End If

            If strnota.sDadAdic1 Is Nothing Then
                strnota.sDadAdic1 = oDefault
            End If

            If strnota.sDadAdic2 Is Nothing Then
                strnota.sDadAdic2 = oDefault
            End If

            If strnota.sDadAdic3 Is Nothing Then
                strnota.sDadAdic3 = oDefault
            End If

            If strnota.sDsBair Is Nothing Then
                strnota.sDsBair = oDefault
            End If

            If strnota.sDsEnd Is Nothing Then
                strnota.sDsEnd = oDefault
            End If

            If strnota.sDsFanta Is Nothing Then
                strnota.sDsFanta = oDefault
            End If

            If strnota.sDsMunic Is Nothing Then
                strnota.sDsMunic = oDefault
            End If

            If strnota.sDtEmis Is Nothing Then
                strnota.sDtEmis = oDefault
            End If

            If strnota.sDtParc Is Nothing Then
                strnota.sDtParc = oDefault
            End If

            If strnota.sDtSai Is Nothing Then
                strnota.sDtSai = oDefault
            End If

            If strnota.sIdePedido Is Nothing Then
                strnota.sIdePedido = oDefault
            End If

            If strnota.sMensagem Is Nothing Then
                strnota.sMensagem = oDefault
            End If

            If strnota.sNaturez Is Nothing Then
                strnota.sNaturez = oDefault
            End If

            If strnota.sNrCep Is Nothing Then
                strnota.sNrCep = oDefault
            End If

            If strnota.sNrCpf Is Nothing Then
                strnota.sNrCpf = oDefault
            End If

            If strnota.sNrFone Is Nothing Then
                strnota.sNrFone = oDefault
            End If

            If strnota.sNrNota Is Nothing Then
                strnota.sNrNota = oDefault
            End If

            If strnota.sNrPerio Is Nothing Then
                strnota.sNrPerio = oDefault
            End If

            If strnota.sNrVenda Is Nothing Then
                strnota.sNrVenda = oDefault
            End If

            If strnota.sNtfMod Is Nothing Then
                strnota.sNtfMod = oDefault
            End If

            If strnota.sNtfSer Is Nothing Then
                strnota.sNtfSer = oDefault
            End If

            If strnota.sTrCgcpf Is Nothing Then
                strnota.sTrCgcpf = oDefault
            End If

            If strnota.sTrDest Is Nothing Then
                strnota.sTrDest = oDefault
            End If

            If strnota.sTrEnder Is Nothing Then
                strnota.sTrEnder = oDefault
            End If

            If strnota.sTrEspec Is Nothing Then
                strnota.sTrEspec = oDefault
            End If

            If strnota.sTrFone Is Nothing Then
                strnota.sTrFone = oDefault
            End If

            If strnota.sTrFrpc Is Nothing Then
                strnota.sTrFrpc = oDefault
            End If

            If strnota.sTrIes Is Nothing Then
                strnota.sTrIes = oDefault
            End If

            If strnota.sTrMarca Is Nothing Then
                strnota.sTrMarca = oDefault
            End If

            If strnota.sTrMunic Is Nothing Then
                strnota.sTrMunic = oDefault
            End If

            If strnota.sTrNum Is Nothing Then
                strnota.sTrNum = oDefault
            End If

            If strnota.sTrPlaca Is Nothing Then
                strnota.sTrPlaca = oDefault
            End If

            If strnota.sTrRazSc Is Nothing Then
                strnota.sTrRazSc = oDefault
            End If

            If strnota.sTrUfCar Is Nothing Then
                strnota.sTrUfCar = oDefault
            End If


        Catch ex As Exception
            Throw New Exception("Erro VerificaNota" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every path ends either by returning True or by throwing, so a caller never receives False. A
    ''' missing file, a mismatch or any error while reading all surface as an exception carrying a
    ''' message for the user.
    ''' </summary>
    Private Shared Function VerificaLojaNF() As Boolean
        Dim obj As StreamReader = Nothing
        Dim sPathLoja As String = New String(String.Empty)
        Dim sFile As String = New String(String.Empty)
        Dim sCgcLoja As String = New String(String.Empty)
        Dim sCodLoja As String = New String(String.Empty)
        Dim sRazaoLoja As String = New String(String.Empty)
        Dim sEstadoLoja As String = New String(String.Empty)

        Try
            Dim iLinha As Integer
            VerificaLojaNF = False
            ' CurDir is the process's current directory, so the file is looked up there and not
            ' necessarily next to the executable.
            sPathLoja = CurDir() & "\" & "LOJANF.txt"

            If File.Exists(sPathLoja) Then

                ' ISO-8859-1 decodes each byte as one character, which keeps accented company
                ' names readable for the comparison with drEmpresa.
                obj = New StreamReader(sPathLoja, System.Text.Encoding.GetEncoding("ISO-8859-1"))
                ' The raw file text goes through Cript with 'N' and then AjeitaPath before any
                ' field is read, so the fields below come from that processed text and not from
                ' the file as stored.
                sFile = Auxiliares.Publicas.objAUX.Cript(obj.ReadToEnd, "N"c)
                obj.Close()

                Auxiliares.Publicas.objAUX.AjeitaPath(sFile, ";")

                ' The loop runs Occurs(sFile, ";") times, and only iterations 0 to 3 read a value,
                ' taking field iLinha + 1 each time. Fields after the fourth are ignored, and a
                ' count below four leaves the unread values empty, which makes the match below
                ' fail.
                For iLinha = 0 To Auxiliares.Publicas.objSTR.Occurs(sFile, ";") - 1
                    With Auxiliares.Publicas.objSTR
                        Select Case iLinha
                            Case 0 : sCodLoja = .RetString(sFile, ";", 1).Trim()
                            Case 1 : sRazaoLoja = .RetString(sFile, ";", 2).Trim()
                            Case 2 : sCgcLoja = .RetString(sFile, ";", 3).Trim()
                            Case 3 : sEstadoLoja = .RetString(sFile, ";", 4).Trim()
                        End Select
                    End With
                Next

                ' All four values must match after trimming: the store code from ProPublicas and
                ' the company's DSC_RAZAO_SOCIAL, NRO_CNPJ and UF from drEmpresa.
                If sCodLoja = Almevik.ProPublicas.sCodLoja _
                AndAlso sRazaoLoja = Auxiliares.Publicas.drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim _
                AndAlso sCgcLoja = Auxiliares.Publicas.drEmpresa("NRO_CNPJ").ToString.Trim _
                AndAlso sEstadoLoja = Auxiliares.Publicas.drEmpresa("UF").ToString.Trim Then
                    VerificaLojaNF = True
                Else
                    Throw New Exception("VerificaLojaNf" & vbNewLine & "Arquivo de Autorização Não Confere !" & vbNewLine &
                        "Entre em Contato com seu Suporte ."
                    )
                End If

            Else
                Throw New Exception("VerificaLojaNf" & vbNewLine & "Arquivo de Autorização Para Geração de Nota Não Localizado !" & vbNewLine &
                   "Entre em Contato com seu Suporte ."
                )
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaLojaNF" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' --------------------------------------------------------------------------------------------------------------------------
    ''' Solicita Download de XML, de acordo com o parametro XML - PATH
    ''' --------------------------------------------------------------------------------------------------------------------------
    Public Shared Function DownLoadXMLNFe(wTela As Form, sDsInt As String, sChave As String) As Boolean
        ' Returns False at once when no key is given. Otherwise it resolves the XML folder from
        ' configuration and creates it if absent, then determines the emitter CNPJ. Only the
        ' integration matching clsInvoicy.WS._sSecaoCfg is handled, and its result comes from
        ' Executar_FuncoesPadrao. Any exception is shown to the user rather than thrown, and the
        ' function then returns whatever bRet held, normally False.
        Dim bRet As Boolean = False
        Try
            If String.IsNullOrEmpty(sChave) = True Then
                MessageBox.Show("Necessário Informar a Chave da NFe ")
                Return bRet
            End If

            Dim oEnvio As New ClassPublicas.strEnvio
            Dim oRet As New ClassPublicas.strResposta

            ' sPathXML is seeded with "XML" before the configuration lookup for section "XML", key
            ' "PATH". If the configuration leaves it unchanged, a relative folder named XML under
            ' the current directory is used.
            oEnvio.sPathXML = "XML"
            Almevik.ProPublicas.Configuracao(wTela, "XML", "PATH", oEnvio.sPathXML, ProPublicas.ConfiguracaoEnum.TEXTO_ESTATICO, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Leitura, "R")
            If Not System.IO.Directory.Exists(oEnvio.sPathXML) Then
                System.IO.Directory.CreateDirectory(oEnvio.sPathXML)
            End If

            Dim sQtdCopia As String = ""
            Dim oNotaCliente As New NotaCliente
            Dim oDestinatario As New NotaCliente
            ' Of the values MontaDestEmit fills, only oNotaCliente.sNroCnpj is used below, as the
            ' emitter CNPJ sent with the request.
            Call MontaDestEmit(sQtdCopia, oDestinatario, oNotaCliente, "")

            ' When MontaDestEmit leaves the CNPJ empty, the company's NRO_CNPJ is used, so the
            ' request always carries an emitter CNPJ.
            If String.IsNullOrEmpty(oNotaCliente.sNroCnpj) = True Then
                oNotaCliente.sNroCnpj = Auxiliares.Publicas.drEmpresa("NRO_CNPJ").ToString.Trim
            End If

            sDsInt = sDsInt.Trim()
            ' All spaces are removed before comparing with the Invoicy section name, and otherwise
            ' the match is exact. Any other integration name only shows a message, and bRet stays
            ' False.
            If sDsInt.Replace(" ", "") = clsInvoicy.WS._sSecaoCfg Then
                Dim oInvoicy As New Invoicy.Consulta

                ' oEnvio carries the integration code "I", the section name, the key, the emitter
                ' CNPJ and the Consulta object, which receives the same key as ChaveAcesso for the
                ' DownloadXML call.
                oEnvio.sCodInt = "I"
                oEnvio.sDscInt = clsInvoicy.WS._sSecaoCfg
                oEnvio.sChave = sChave
                oEnvio.sCNPJEmissor = oNotaCliente.sNroCnpj
                oEnvio.oEnvio = oInvoicy

                oInvoicy.ChaveAcesso = sChave

                bRet = clsInvoicy.Executar_FuncoesPadrao(wTela, Auxiliares.clsEnum.ToDescriptionFromEnum(clsInvoicy.enumFuncoesPadroes.DownloadXML), clsInvoicy.enumURLs.Consulta, oEnvio, oRet)
            Else
                MessageBox.Show("Integração Não Desenvolvida: [" & sDsInt.Trim() & "]")
            End If
        Catch ex As Exception
            MessageBox.Show("DownLoadXMLNFe: " & vbNewLine & ex.Message)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Returns the XML attribute name of the tax situation code for sTipo "ICMS_SN", "COFINS" or
    ''' "PIS". It returns an empty string when oImp is Nothing, when sTipo is any other value, or
    ''' when the matching tax group or its Item is absent.
    ''' </summary>
    Public Shared Function GetCodigoCST(oImp As NFeSefaz.TNFeInfNFeDetImposto, sTipo As String) As String
        Dim sRet As String = ""

        If oImp IsNot Nothing Then
            Select Case sTipo
                Case "ICMS_SN"
                    If oImp.Items IsNot Nothing AndAlso oImp.Items.Count > 0 Then
                        ' Items is scanned in order, and only an element whose exact type is
                        ' TNFeInfNFeDetImpostoICMS is examined. The loop ends at the first one
                        ' that yields a non-empty code.
                        For Each oTpImp As Object In oImp.Items
                            If oTpImp.GetType = GetType(NFeSefaz.TNFeInfNFeDetImpostoICMS) Then
                                ' The ICMS group's Item is accessed late-bound. When its type name
                                ' contains "ICMSICMSSN", the CSOSN field is read; otherwise CST is
                                ' read, so both kinds of ICMS group return a code.
                                If oTpImp.Item.GetType().Name.IndexOf("ICMSICMSSN") > -1 Then
                                    sRet = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(CType(CType(oTpImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item.CSOSN, [Enum]))
                                Else
                                    sRet = Auxiliares.clsEnum.ToNameXmlAttrNameFromEnum(CType(CType(oTpImp, NFeSefaz.TNFeInfNFeDetImpostoICMS).Item.CST, [Enum]))
                                End If
                            End If

                            If sRet <> String.Empty Then
                                Exit For
                            End If
                        Next
                    End If
                Case "COFINS"
                    If oImp.COFINS IsNot Nothing AndAlso oImp.COFINS.Item IsNot Nothing Then
                        ' The runtime type of CST is passed along with its value, so the XML name
                        ' is resolved from whichever enum type this COFINS group uses. The PIS
                        ' branch below works the same way.
                        sRet = Auxiliares.clsEnum.ToNameXmlAttrNameFromType(oImp.COFINS.Item.CST.GetType(), oImp.COFINS.Item.CST)
                    End If
                Case "PIS"
                    If oImp.PIS IsNot Nothing AndAlso oImp.PIS.Item IsNot Nothing Then
                        sRet = Auxiliares.clsEnum.ToNameXmlAttrNameFromType(oImp.PIS.Item.CST.GetType(), oImp.PIS.Item.CST)
                    End If
            End Select
        End If

        Return sRet
    End Function

#End Region

End Class
