' Loads each external integration's settings from the configuration table, builds one handler
' object per active integration and runs them on a polling worker loop. GetIntegracoes turns the
' INTEGRACOESOUTRAS_<name> and INTEGRACOESOUTRAS_PRODUTOS_<name> sections into IntegracoesAtivas
' and IntegracoesDadosProdutos entries, using reflection over the public fields. PutIntegracoes
' and PutIntegracoesDadosProdutos write those fields back as key/value rows. Executar loops once
' per second while tsStatus stays below Cancelada, and other threads steer it by setting tsStatus.
' Ativos and DadosProdutos are shared by the loop, the loaders and the handler objects, which
' receive this instance.
Imports System.Threading
Imports System.Drawing
Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports Almevik.ProPublicas
Imports Integracao.Integracoes.ClassConexao
Imports Integracao.Integracoes.ClassComandosSQL
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.Windows.Forms

''' <summary>
''' Owns the active integration list and the product mapping list, and drives both the settings
''' round trip and the worker loop over them.
''' </summary>
Public Class ClassIntegracoes
    ''' <summary>
    ''' Raised through onDisplayMessage; handlers run on whichever thread raised it, which inside
    ''' Executar is the worker thread.
    ''' </summary>
    Public Event onInfoLabel(ByVal sTexto As String, ByVal bErro As Boolean)
    Public PathIntegracao As String
    ''' <summary>
    ''' True only when online.ini has Debug / "Integracoes Tela" = "S"; Executar passes it as the
    ''' error flag of its routine status messages.
    ''' </summary>
    Public bDebugDSV As Boolean
    ''' <summary>
    ''' Connection choice handed to every database read and write in this class.
    ''' </summary>
    Private ConectarEm As Auxiliares.Auxiliar.TipoConexao
    Private wTela As IWin32Window

    ''' <summary>
    ''' Replaced as a whole by Ativo; entries keep their handler object in oClass, so a reload drops
    ''' every handler and new ones are built on the next pass.
    ''' </summary>
    Private proAtivos As List(Of IntegracoesAtivas)
    Property Ativos As List(Of IntegracoesAtivas)
        Get
            Return proAtivos
        End Get
        Set(value As List(Of IntegracoesAtivas))
            proAtivos = value
        End Set
    End Property

    ''' <summary>
    ''' Filled while GetIntegracoes runs, across all integrations; entries are told apart by
    ''' CodigoIntegracao, and each handler gets only the entries with its own code.
    ''' </summary>
    Private proDadosProdutos As List(Of IntegracoesDadosProdutos)
    Property DadosProdutos As List(Of IntegracoesDadosProdutos)
        Get
            Return proDadosProdutos
        End Get
        Set(value As List(Of IntegracoesDadosProdutos))
            proDadosProdutos = value
        End Set
    End Property

    ''' <summary>
    ''' One date range per active integration, built by SetarKeyF6Datas and searched with
    ''' FindIndexKeyF6Datas.
    ''' </summary>
    Private prolstKeyF6Datas As List(Of KeyF6Datas)
    Property olstKeyF6Datas As List(Of KeyF6Datas)
        Get
            Return prolstKeyF6Datas
        End Get
        Set(ByVal value As List(Of KeyF6Datas))
            prolstKeyF6Datas = value
        End Set
    End Property

    Private prbTerminarThread As Boolean
    ''' <summary>
    ''' Starts as Stoped; Executar also sets it back to Stoped when it ends, whatever ended it.
    ''' </summary>
    Private prtsStatus As ThreadStatus = ThreadStatus.Stoped
    Property tsStatus As ThreadStatus
        Get
            Return prtsStatus
        End Get
        Set(value As ThreadStatus)
            prtsStatus = value
        End Set
    End Property

    Property TerminarThread As Boolean
        Get
            Return prbTerminarThread
        End Get
        Set(value As Boolean)
            prbTerminarThread = value
        End Set
    End Property

    ''' <summary>
    ''' Ativos starts empty, so Executar runs no integration until Ativo is called or tsStatus is
    ''' set to Start.
    ''' </summary>
    Public Sub New(ByVal pwTela As IWin32Window, pConectarEm As Auxiliares.Auxiliar.TipoConexao)
        ConectarEm = pConectarEm
        wTela = pwTela
        ' Relative to the process's current directory at construction time, so a later directory
        ' change does not move it.
        PathIntegracao = Path.Combine(CurDir, "Integracao")
        proAtivos = New List(Of IntegracoesAtivas)

        prtsStatus = ThreadStatus.Stoped
        prbTerminarThread = False

        ' Cria o Diretorio se nao existir
        If Not IO.Directory.Exists(PathIntegracao) Then
            IO.Directory.CreateDirectory(PathIntegracao)
        End If

        DebugDesenvolvimento()
    End Sub

    ''' <summary>
    ''' Every status message goes through here, so onInfoLabel is the only channel to the screen.
    ''' </summary>
    Protected Sub onDisplayMessage(ByVal sTexto As String, ByVal bErro As Boolean)
        RaiseEvent onInfoLabel(sTexto, bErro)
    End Sub

    ''' <summary>
    ''' Public forwarder to the same event, so objects that hold this instance can report through
    ''' it.
    ''' </summary>
    Public Sub onDisplayMessageClasses(ByVal msg As String, ByVal log As Boolean)
        onDisplayMessage(msg, log)
    End Sub

    ''' <summary>
    ''' Blocks until tsStatus reaches Cancelada or higher, so it is meant to run on its own thread.
    ''' Each tick runs the integrations unless paused, then handles a pending Start or Pausar
    ''' request and sleeps one second. For example, with tsStatus set to Start by another thread,
    ''' the next tick runs the current list, reloads it through Ativo, rereads the debug flag and
    ''' moves to Started.
    ''' </summary>
    Public Sub Executar(ByVal oQuemChama As Object)
        Try
            ' Nothing becomes "", so the caller text passed to the handlers is always a trimmed
            ' string.
            oQuemChama = If(oQuemChama, "").ToString.Trim

            prtsStatus = ThreadStatus.Started
            onDisplayMessage("Iniciou Thread Integracoes", bDebugDSV)

            ' Depends on the numeric order of ThreadStatus: Start, Started, Pausada and Pausar (0
            ' to 15) keep looping, and Cancelada, Stop and Stoped (900 and up) end it.
            While prtsStatus < ThreadStatus.Cancelada
                ' Only Pausada skips the work; with Pausar set, this tick still runs the
                ' integrations before it becomes Pausada below.
                If Not prtsStatus = ThreadStatus.Pausada Then
                    If Not (proAtivos Is Nothing) AndAlso proAtivos.Count > 0 Then
                        If Not sCodLoja = String.Empty AndAlso drEmpresa IsNot Nothing Then
                            ' Needs both the store code and the company row; without them the tick
                            ' only reports the missing store.
                            VerificarIntegracoesClasses(oQuemChama.ToString)
                        Else
                            onDisplayMessage("Loja nao Localizada !", bDebugDSV)
                        End If
                    End If

                    ' Start and Pausar are requests made by other threads; this block turns them
                    ' into the states Started and Pausada.
                    Select Case prtsStatus
                        ' Se Chamado Start executa novamente
                        Case ThreadStatus.Start
                            onDisplayMessage("Verificando Integracoes Ativas !", bDebugDSV)
                            ' The return value is not used; an empty result leaves Ativos Nothing,
                            ' and the next ticks then do nothing.
                            Me.Ativo()

                            DebugDesenvolvimento()
                            onDisplayMessage("Integracoes Reiniciada", bDebugDSV)
                            ' The check keeps a pause or stop request made while reloading from
                            ' being overwritten with Started.
                            If prtsStatus < ThreadStatus.Pausada Then prtsStatus = ThreadStatus.Started

                            ' Se chamado Pausar executa novamente
                        Case ThreadStatus.Pausar
                            DebugDesenvolvimento()
                            onDisplayMessage("Integracoes Pausada", bDebugDSV)
                            ' Moves to Pausada unless a stop was requested meanwhile, so a later
                            ' Start is needed to resume.
                            If prtsStatus < ThreadStatus.Cancelada Then prtsStatus = ThreadStatus.Pausada
                    End Select
                End If
                ' The one-second sleep is the polling interval, and so the longest delay before a
                ' status change is seen.
                Thread.Sleep(1000)
            End While

        Catch ThEx As ThreadAbortException
            prtsStatus = ThreadStatus.Cancelada
            onDisplayMessage("Integracoes Cancelada", True)
            Thread.Sleep(200)

        Catch ex As Exception
            onDisplayMessage("ClassIntegracoes (Ex): " & ex.Message, True)
            Thread.Sleep(200)
        Finally
            ' Runs after both catch blocks as well, so Cancelada set there never outlasts the
            ' method.
            prtsStatus = ThreadStatus.Stoped
            onDisplayMessage("Integracoes Parada", True)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads only the integrations whose stored status is "A" into Ativos. An exception is
    ''' swallowed and returns False, leaving Ativos as it was, while DadosProdutos has already been
    ''' cleared by GetIntegracoes.
    ''' </summary>
    Public Function Ativo() As Boolean
        Dim blRet As Boolean = False

        Try
            proAtivos = GetIntegracoes("A")
            blRet = Not (proAtivos Is Nothing) AndAlso proAtivos.Count > 0

        Catch ex As Exception
        End Try

        Return blRet
    End Function

    ''' <summary>
    ''' Opens the settings form modally over wTela, passing this instance; any error is reported in
    ''' a message box instead of being thrown.
    ''' </summary>
    Public Sub Configurar()
        Try
            Dim oInteracoes As New FormConfigIntegracoes
            oInteracoes.oClassIntegracoes = Me
            oInteracoes.ShowDialog(wTela)

        Catch ex As Exception
            MessageBox.Show(wTela, "Integrações-Configurar: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Called at construction and on each Start or Pausar request, so editing online.ini takes
    ''' effect without a restart.
    ''' </summary>
    Private Sub DebugDesenvolvimento()
        Dim sDebug As String = "N"

        objINI.VarInis("Debug", "Integracoes Tela", sDebug, Path.Combine(CurDir, "online.ini"), "RW")
        ' Case-sensitive after trimming: "S" turns debug on, and "s" or any other value turns it
        ' off.
        bDebugDSV = sDebug.Trim = "S"
    End Sub

    ''' <summary>
    ''' Gives -1 when the list is Nothing or empty, or when no entry has this code with both dates
    ''' filled; otherwise the first matching index.
    ''' </summary>
    Public Function FindIndexKeyF6Datas(ByVal sCodigo As String) As Integer
        Dim nRet As Integer = -1
        If Not (prolstKeyF6Datas Is Nothing) AndAlso prolstKeyF6Datas.Count > 0 Then
            nRet = prolstKeyF6Datas.FindIndex(Function(oItem) oItem.CodigoIntegracao = sCodigo AndAlso oItem.DtInicio <> String.Empty AndAlso oItem.DtFim <> String.Empty)
        End If

        Return nRet
    End Function

    ''' <summary>
    ''' Key matching ignores case and surrounding spaces, and the first matching row wins. For
    ''' example, key " URL " matches a row whose dsc_chave is "url". No rows, a blank key or no
    ''' match all give "".
    ''' </summary>
    Public Function GetConfiguracaoValorByChave(ByVal drCfg() As DataRow, ByVal sDscChave As String) As String
        Dim sRet As String = ""

        sDscChave = (sDscChave & "").Trim.ToLower
        If Not drCfg Is Nothing AndAlso drCfg.Count > 0 AndAlso Not sDscChave = String.Empty Then
            For Each w In drCfg
                If w("dsc_chave").ToString.Trim.ToLower = sDscChave Then
                    sRet = w("dsc_valor").ToString.Trim
                    Exit For
                End If
            Next
        End If

        Return sRet
    End Function

    ''' <summary>
    ''' Goes through every enumIntegracao member and selects its settings rows by section name. With
    ''' sStatus "A", only members that have a status row equal to "A" are returned. With an empty
    ''' sStatus, every member is returned, even one with no rows, carrying only Codigo and
    ''' Descricao. When nothing qualifies, the result is Nothing, not an empty list. Product rows
    ''' are loaded for each included member.
    ''' </summary>
    Public Function GetIntegracoes(ByVal sStatus As String) As List(Of IntegracoesAtivas)
        Dim dtRetConf As DataTable = Nothing
        Dim drConfigIntegracao() As DataRow = Nothing

        Dim oResultClass As IntegracoesAtivas = Nothing
        Dim oIntegracoesAtivas As List(Of IntegracoesAtivas) = Nothing
        ' Cleared first so that product entries from an earlier load never mix with this one; an
        ' exception later leaves it partly filled.
        proDadosProdutos = Nothing

        Try
            Integracao.Integracoes.ClassPublicas.GetIntegracoes(dtRetConf, ConectarEm)

            sStatus = (sStatus & "").ToString.Trim

            ' The member name builds the section, e.g. LocAPP gives INTEGRACOESOUTRAS_LocAPP,
            ' while its Description ("LAPP") becomes the Codigo.
            For Each iEnum As enumIntegracao In [Enum].GetValues(GetType(enumIntegracao))
                ' Carrega apenas os ativos
                drConfigIntegracao = Nothing
                If Not dtRetConf Is Nothing Then
                    drConfigIntegracao = dtRetConf.Select("dsc_secao = 'INTEGRACOESOUTRAS_" & iEnum.ToString & "'")
                End If

                Dim bAdd As Boolean = Not drConfigIntegracao Is Nothing AndAlso drConfigIntegracao.Count > 0
                If bAdd AndAlso Not sStatus = String.Empty Then
                    ' Quotes in the status are doubled so they stay inside the filter's string
                    ' literal.
                    Dim drStatus() As DataRow = drConfigIntegracao.CopyToDataTable.Select("dsc_chave = 'status' and dsc_valor = '" & sStatus.Replace("'", "''") & "'")
                    bAdd = Not drStatus Is Nothing AndAlso drStatus.Count > 0
                Else
                    ' Reached both for an empty status, which includes the member, and for a
                    ' member with no rows, which excludes it under a status filter.
                    bAdd = sStatus = String.Empty
                End If

                If bAdd Then
                    oResultClass = PutConfiguracoesInClass(iEnum, drConfigIntegracao)
                    If Not oResultClass Is Nothing Then
                        If oIntegracoesAtivas Is Nothing Then
                            oIntegracoesAtivas = New List(Of IntegracoesAtivas)
                        End If

                        oIntegracoesAtivas.Add(oResultClass)
                    End If

                    ' Runs for every included member, including one with no settings rows, so that
                    ' member's product mappings still load.
                    PutConfiguracoesInClassProdutos(iEnum, dtRetConf)
                End If
            Next

        Catch ex As Exception
            oIntegracoesAtivas = Nothing
            Throw
        End Try

        Return oIntegracoesAtivas
    End Function

    ''' <summary>
    ''' Builds missing handler objects with caller text "C" without running them; entries that
    ''' already have a handler keep it. Entries are changed in place.
    ''' </summary>
    Public Sub IniciarClassesIntegracao(ByRef oIntegracoesAtivas As List(Of IntegracoesAtivas))
        If Not oIntegracoesAtivas Is Nothing AndAlso oIntegracoesAtivas.Count > 0 Then
            For Each w In oIntegracoesAtivas
                If IsIntegracoesEnumFromDescription(w.Codigo) Then
                    Dim oProDtIntegracao As List(Of IntegracoesDadosProdutos) = Nothing

                    ' Dispatches on the member whose Description equals the stored code; the
                    ' description check just above keeps unknown codes out of this conversion.
                    Select Case clsEnum.ToEnumFromDescription(Of enumIntegracao)(w.Codigo)
                        Case enumIntegracao.Conciliadora
                            If w.oClass Is Nothing Then
                                If Not proDadosProdutos Is Nothing Then
                                    oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = w.Codigo)
                                End If

                                w.oClass = New ClassConciliadora("C", Me, w, oProDtIntegracao)
                            End If
                        Case enumIntegracao.LocAPP
                            If w.oClass Is Nothing Then
                                If Not proDadosProdutos Is Nothing Then
                                    oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = w.Codigo)
                                End If

                                w.oClass = New ClassLocAPP("C", Me, w, oProDtIntegracao)
                            End If
                        Case enumIntegracao.WSRalsaNex
                            If w.oClass Is Nothing Then
                                If Not proDadosProdutos Is Nothing Then
                                    oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = w.Codigo)
                                End If

                                w.oClass = New ClassWSRalsaNex("C", Me, w, oProDtIntegracao)
                            End If
                        Case enumIntegracao.SolleNix
                            If w.oClass Is Nothing Then
                                If Not proDadosProdutos Is Nothing Then
                                    oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = w.Codigo)
                                End If

                                w.oClass = New ClassSolleNix("C", Me, w, oProDtIntegracao)
                            End If
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' True only when exactly one enumIntegracao member has a Description equal to sEnum, compared
    ''' case-sensitively: "LAPP" gives True and "lapp" gives False. Any exception gives False.
    ''' </summary>
    Private Function IsIntegracoesEnumFromDescription(ByVal sEnum As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' Includes the enum's own value field, which has no Description attribute and so drops
            ' out of the join.
            Dim fields() As FieldInfo = GetType(enumIntegracao).GetFields()
            Dim result = From f In fields
                         From p In f.GetCustomAttributes(GetType(DescriptionAttribute), False) _
                            Select New With {.Field = f, .Att = p}
            Dim d = result.Where(Function(a) DirectCast(a.Att, DescriptionAttribute).Description = sEnum)

            ' SingleOrDefault throws if two members share a description; the catch then returns
            ' False.
            bRet = d.SingleOrDefault IsNot Nothing

        Catch ex As Exception
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Sets Codigo from the member's Description and Descricao from its name, then fills every
    ''' public field from the row whose key is the field name, in any case. A field with no matching
    ''' row gets "" or the integer conversion of "".
    ''' </summary>
    Public Function PutConfiguracoesInClass(ByVal oEnum As enumIntegracao, ByVal drCFG() As DataRow) As IntegracoesAtivas
        Dim oResultClass As New ClassIntegracoes.IntegracoesAtivas

        oResultClass.Codigo = EnumDescription(oEnum)
        oResultClass.Descricao = oEnum.ToString

        If Not drCFG Is Nothing AndAlso drCFG.Count > 0 Then
            ' Preenche as Propriedades de  ClassIntegracoes.IntegracoesAtivas
            Dim sCampo As String
            Dim Val As String
            ' Codigo and Descricao are properties, not fields, so GetFields lists only the public
            ' fields, oClass among them, which is skipped by name.
            For Each w As FieldInfo In GetType(ClassIntegracoes.IntegracoesAtivas).GetFields()
                sCampo = w.Name.ToUpper
                ' Nao Executa se for Campo Codigo, Descricao, oClass
                If Not ("CODIGO") = sCampo AndAlso Not ("DESCRICAO") = sCampo AndAlso Not ("OCLASS") = sCampo Then
                    Val = GetConfiguracaoValorByChave(drCFG, sCampo)
                    ' Short and Long fields also go through this integer conversion; every other
                    ' field receives the raw string.
                    If w.FieldType Is GetType(Short) OrElse w.FieldType Is GetType(Integer) OrElse w.FieldType Is GetType(Long) Then
                        w.SetValue(oResultClass, objAUX.IXROVELStrToInt(Val))
                    Else
                        w.SetValue(oResultClass, Val)
                    End If
                End If
            Next
        End If

        Return oResultClass
    End Function

    ''' <summary>
    ''' Reads the INTEGRACOESOUTRAS_PRODUTOS_&lt;name&gt; rows into DadosProdutos, matching each key
    ''' to a field of IntegracoesDadosProdutos by upper-case name; rows whose key names no field
    ''' still add an entry holding only the integration code and name.
    ''' </summary>
    Public Sub PutConfiguracoesInClassProdutos(ByVal oEnum As enumIntegracao, ByVal dtIntegracoes As DataTable)
        Dim drConfigProds() As DataRow = Nothing
        Dim oResultClass As IntegracoesDadosProdutos = Nothing
        Dim sCampo As String
        Dim Val As String

        If Not dtIntegracoes Is Nothing Then
            drConfigProds = dtIntegracoes.Select("dsc_secao = 'INTEGRACOESOUTRAS_PRODUTOS_" & oEnum.ToString & "'")
        End If

        If Not drConfigProds Is Nothing AndAlso drConfigProds.Count > 0 Then
            For Each w In drConfigProds
                ' Each settings row becomes its own entry, with only one field filled from that
                ' row, except the rows of one mapping, which fill that mapping's entry.
                oResultClass = New IntegracoesDadosProdutos
                ' Preenche as Propriedades de  ClassIntegracoes.IntegracoesDadosProdutos
                oResultClass.CodigoIntegracao = EnumDescription(oEnum)
                oResultClass.DescricaoIntegracao = oEnum.ToString

                Dim aCampos As FieldInfo() = GetType(IntegracoesDadosProdutos).GetFields()
                sCampo = w("dsc_chave").ToString.Trim.ToUpper
                ' Product keys have the form CODIGO_<CodigoWelsarel> or MODALIDADE_<CodigoWelsarel>,
                ' as written by PutIntegracoesDadosProdutos. For example, dsc_chave "codigo_123"
                ' with dsc_valor "7891" gives Codigo "7891" and CodigoWelsarel "123".
                If sCampo.IndexOf("CODIGO_") > -1 OrElse sCampo.IndexOf("MODALIDADE_") > -1 Then
                    Val = objSTR.RetString(sCampo, "_", 2).Trim
                    sCampo = objSTR.RetString(sCampo, "_", 1).Trim

                    Dim iPos As Integer = If(proDadosProdutos Is Nothing, -1, proDadosProdutos.FindIndex(Function(oItem) oItem.CodigoIntegracao = oResultClass.CodigoIntegracao AndAlso oItem.CodigoWelsarel = Val))
                    ' The entry is removed and added again below, so it stays in the list once,
                    ' now at the end, with the field from this row added.
                    If iPos > -1 Then oResultClass = proDadosProdutos(iPos) : proDadosProdutos.RemoveAt(iPos)
                    oResultClass.CodigoWelsarel = Val
                End If

                ' After the split, sCampo is CODIGO or MODALIDADE, which match the Codigo and
                ' Modalidade fields.
                Dim oCampo = aCampos.FirstOrDefault(Function(oItem) oItem.Name.ToUpper = sCampo)
                If Not oCampo Is Nothing Then
                    Val = w("dsc_valor").Trim

                    If oCampo.FieldType Is GetType(Short) OrElse oCampo.FieldType Is GetType(Integer) OrElse oCampo.FieldType Is GetType(Long) Then
                        oCampo.SetValue(oResultClass, objAUX.IXROVELStrToInt(Val))
                    Else
                        oCampo.SetValue(oResultClass, Val)
                    End If
                End If

                If Not oResultClass Is Nothing Then
                    If proDadosProdutos Is Nothing Then
                        proDadosProdutos = New List(Of IntegracoesDadosProdutos)
                    End If

                    proDadosProdutos.Add(oResultClass)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces the integration's section with one row per non-empty public field, then writes the
    ''' product mappings that carry the same Codigo. Returns True even when Codigo or Descricao is
    ''' empty and nothing was written; exceptions are rethrown.
    ''' </summary>
    Public Function PutIntegracoes(ByVal oIntegracoesAtivas As IntegracoesAtivas) As Boolean
        Dim bRet As Boolean = False

        Try
            If Not oIntegracoesAtivas Is Nothing Then
                Dim sSQL As String = ""
                Dim sSecao As String = ""

                If Not oIntegracoesAtivas.Codigo = String.Empty AndAlso Not oIntegracoesAtivas.Descricao = String.Empty Then
                    ' Upper-cased here, so a Descricao of "LocAPP" writes the section
                    ' INTEGRACOESOUTRAS_LOCAPP.
                    sSecao = "INTEGRACOESOUTRAS_" & oIntegracoesAtivas.Descricao.Trim.ToUpper

                    ' Ordena Campos Alfabeticos do N# do SQL
                    Dim aPro As FieldInfo() = GetType(IntegracoesAtivas).GetFields()
                    ' Sorting by name keeps the insert order stable from one save to the next.
                    Dim aordPro As FieldInfo() = (From oVar In aPro Order By oVar.Name Select oVar).ToArray

                    'DELETAR_CONFIGURACAO 
                    sSQL = Integracao.Integracoes.ClassComandosSQL.DeleteTBConfiguracao()
                    Dim sCampo As String
                    Dim sValou As String
                    For Each wO As FieldInfo In aordPro
                        sCampo = wO.Name.ToUpper
                        ' Nao Executa se for Campo Codigo, Descricao, oClass
                        If Not ("CODIGO") = sCampo AndAlso Not ("DESCRICAO") = sCampo AndAlso Not ("OCLASS") = sCampo Then

                            If wO.FieldType Is GetType(Short) OrElse wO.FieldType Is GetType(Integer) OrElse wO.FieldType Is GetType(Long) Then
                                ' Integer fields are written only when greater than zero, so a
                                ' zero or negative value is stored as no row at all.
                                If wO.GetValue(oIntegracoesAtivas) > 0 Then
                                    sValou = wO.GetValue(oIntegracoesAtivas)
                                Else
                                    sValou = ""
                                End If
                            Else
                                sValou = wO.GetValue(oIntegracoesAtivas)
                            End If

                            If Not sValou Is Nothing AndAlso Not sValou = String.Empty Then
                                ' Each insert's key and value are filled at once, right after it
                                ' is appended, while the values shared by every row are filled
                                ' once at the end.
                                sSQL &= Integracao.Integracoes.ClassComandosSQL.InsertTBConfiguracao()

                                sSQL = sSQL.Parametro("dscchave", sCampo)
                                sSQL = sSQL.Parametro("dscvalor", sValou)
                            End If
                        End If
                    Next

                    ' The same store, section, user, empty terminal and flag apply to the delete
                    ' and to every insert in the batch.
                    sSQL = sSQL.Parametro("codloja", sCodLoja)
                    sSQL = sSQL.Parametro("dscsecao", sSecao)
                    sSQL = sSQL.Parametro("codusuariosistema", sUser)
                    sSQL = sSQL.Parametro("codterminal", "")
                    sSQL = sSQL.Parametro("flgtipo", 1.ToString())  ' Este campo na versao 1.0 era a FILIAL, a partir desta deletar todas as chaves desta secao em todas as filiais , Sempre vai 1

                    PutDadosBD(sSQL, ConectarEm)
                End If

                ' Tudo foi gravado
                bRet = True

                ' Grava os dados produtos
                If Not proDadosProdutos Is Nothing Then
                    ' Overrides the True above with the product result, which is False when no
                    ' product entry has this code.
                    bRet = PutIntegracoesDadosProdutos(proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = oIntegracoesAtivas.Codigo))
                End If
            End If

        Catch ex As Exception
            bRet = False
            Throw
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Writes the whole list as one section, named from the first entry's DescricaoIntegracao, so
    ''' every entry must belong to the same integration. Each kept entry gives
    ''' CODIGO_&lt;CodigoWelsarel&gt; and MODALIDADE_&lt;CodigoWelsarel&gt; rows, the form
    ''' PutConfiguracoesInClassProdutos reads back. An empty or Nothing list writes nothing and
    ''' returns False.
    ''' </summary>
    Public Function PutIntegracoesDadosProdutos(ByVal oIntegracoesProdutos As List(Of IntegracoesDadosProdutos)) As Boolean
        Dim bRet As Boolean = False

        Try
            If Not oIntegracoesProdutos Is Nothing AndAlso oIntegracoesProdutos.Count > 0 Then
                Dim sSQL As String
                Dim sSecao As String

                ' Deleta Tods as Chaves de todas as Filiais desta Secao
                sSQL = Integracao.Integracoes.ClassComandosSQL.DeleteTBConfiguracao()
                ' If every entry is skipped, the batch holds only the delete, so the section ends
                ' up empty.
                For Each w In oIntegracoesProdutos
                    ' Entries without CodigoWelsarel or DescricaoIntegracao are not written.
                    If Not w.CodigoWelsarel = String.Empty AndAlso Not w.DescricaoIntegracao = String.Empty Then
                        ' Ordena Campos Alfabeticos do N# do SQL
                        Dim aPro As FieldInfo() = GetType(IntegracoesDadosProdutos).GetFields()
                        Dim aordPro As FieldInfo() = (From oVar In aPro Order By oVar.Name Select oVar).ToArray

                        Dim sCampo As String
                        ' The start value is always replaced inside the loop before it is used.
                        Dim sValor As String = w.Codigo
                        For Each wO As FieldInfo In aordPro
                            sCampo = wO.Name.ToUpper
                            ' Nao Executa se for Campo CodigoIntegracao, CodigoWelsarel, DescricaoIntegracao
                            If Not ("CODIGOINTEGRACAO") = sCampo AndAlso Not ("CODIGOWELSAREL") = sCampo AndAlso Not ("DESCRICAOINTEGRACAO") = sCampo Then
                                If wO.FieldType Is GetType(Short) OrElse wO.FieldType Is GetType(Integer) OrElse wO.FieldType Is GetType(Long) Then
                                    If wO.GetValue(w) > 0 Then
                                        sValor = wO.GetValue(w)
                                    Else
                                        sValor = ""
                                    End If
                                Else
                                    sValor = wO.GetValue(w)
                                End If

                                ' With the field names sorted, the emitted rows for one entry are
                                ' CODIGO_x, then MODALIDADE_x.
                                If sCampo = "CODIGO" OrElse sCampo = "MODALIDADE" Then
                                    ' Every mapping needs its own keys, so the code becomes for
                                    ' example CODIGO_123 and the modalidade MODALIDADE_123 when
                                    ' CodigoWelsarel is "123".
                                    sCampo &= "_" & w.CodigoWelsarel
                                End If

                                If Not sValor Is Nothing AndAlso Not sValor = String.Empty Then
                                    sSQL &= Integracao.Integracoes.ClassComandosSQL.InsertTBConfiguracao()
                                    sSQL = sSQL.Parametro("dscchave", sCampo)
                                    sSQL = sSQL.Parametro("dscvalor", sValor)
                                End If
                            End If
                        Next
                    End If
                Next

                ' Todos pertence de uma mesma integracao
                sSecao = "INTEGRACOESOUTRAS_PRODUTOS_" & oIntegracoesProdutos(0).DescricaoIntegracao.Trim.ToUpper

                sSQL = sSQL.Parametro("codloja", sCodLoja)
                sSQL = sSQL.Parametro("dscsecao", sSecao)
                sSQL = sSQL.Parametro("codusuariosistema", sUser)
                sSQL = sSQL.Parametro("codterminal", "")
                sSQL = sSQL.Parametro("flgtipo", 1.ToString())  ' Este campo na versao 1.0 era a FILIAL, a partir desta deletar todas as chaves desta secao em todas as filiais , Sempre vai 1

                ' The delete and all the inserts go to the database in a single call.
                PutDadosBD(sSQL, ConectarEm)
                bRet = True
            End If

        Catch ex As Exception
            bRet = False
            Throw
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Gives every active integration the same date range; with no active integrations the previous
    ''' list is kept unchanged.
    ''' </summary>
    Public Sub SetarKeyF6Datas(ByVal sDtInicio As String, ByVal sDtFim As String)
        If Not proAtivos Is Nothing AndAlso proAtivos.Count > 0 Then
            prolstKeyF6Datas = New List(Of KeyF6Datas)
            For Each w In proAtivos
                prolstKeyF6Datas.Add(New KeyF6Datas With {.CodigoIntegracao = w.Codigo, .DtInicio = sDtInicio, .DtFim = sDtFim})
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs each active integration once, in list order. A handler is built the first time with the
    ''' caller text and that integration's product entries, then kept in oClass, so later ticks
    ''' reuse it. An exception from any handler is swallowed and skips the rest of the list for this
    ''' tick.
    ''' </summary>
    Private Sub VerificarIntegracoesClasses(ByVal psQuemChama As String)
        Dim oProDtIntegracao As List(Of IntegracoesDadosProdutos)

        Try
            ' Executa as Multi-integracoes
            For Each integr In proAtivos
                ' Checked before each integration, so a pause or stop request (any value above
                ' Started) takes effect between handlers, not only between ticks.
                If prtsStatus > ThreadStatus.Started Then
                    Exit For
                Else
                    If IsIntegracoesEnumFromDescription(integr.Codigo) Then
                        oProDtIntegracao = Nothing

                        Select Case clsEnum.ToEnumFromDescription(Of enumIntegracao)(integr.Codigo)
                            Case enumIntegracao.Conciliadora
                                If integr.oClass Is Nothing Then
                                    If Not proDadosProdutos Is Nothing Then
                                        oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = integr.Codigo)
                                    End If

                                    integr.oClass = New ClassConciliadora(psQuemChama, Me, integr, oProDtIntegracao)
                                End If

                                ' The cast matches the handler type built in this same branch.
                                DirectCast(integr.oClass, ClassConciliadora).Executar()
                            Case enumIntegracao.LocAPP
                                If integr.oClass Is Nothing Then
                                    If Not proDadosProdutos Is Nothing Then
                                        oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = integr.Codigo)
                                    End If

                                    integr.oClass = New ClassLocAPP(psQuemChama, Me, integr, oProDtIntegracao)
                                End If

                                DirectCast(integr.oClass, ClassLocAPP).Executar()
                            Case enumIntegracao.WSRalsaNex
                                If integr.oClass Is Nothing Then
                                    If Not proDadosProdutos Is Nothing Then
                                        oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = integr.Codigo)
                                    End If

                                    integr.oClass = New ClassWSRalsaNex(psQuemChama, Me, integr, oProDtIntegracao)
                                End If

                                DirectCast(integr.oClass, ClassWSRalsaNex).Executar()
                            Case enumIntegracao.SolleNix
                                If integr.oClass Is Nothing Then
                                    If Not proDadosProdutos Is Nothing Then
                                        oProDtIntegracao = proDadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = integr.Codigo)
                                    End If

                                    integr.oClass = New ClassSolleNix(psQuemChama, Me, integr, oProDtIntegracao)
                                End If

                                DirectCast(integr.oClass, ClassSolleNix).Executar()
                            ' Reached only if a member has a Description but no branch here.
                            Case Else
                                onDisplayMessage("(ND): " & integr.Codigo & " - " & integr.Descricao, True)
                        End Select
                    Else
                        onDisplayMessage("(ND): " & integr.Codigo & " - " & integr.Descricao, True)
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
#Region "Enums"
    ''' <summary>
    ''' The numeric order is relied on: Executar loops while the value is below Cancelada, and
    ''' VerificarIntegracoesClasses stops the pass above Started. Several names share a value, so a
    ''' value cannot be read back to a single name.
    ''' </summary>
    Public Enum ThreadStatus
        Start = 0
        Started = 10
        Pausada = 11
        Pausar = 15
        Cancelada = 900
        [Stop] = 995
        Stoped = 999
        ' The names OBDALIN (077) gives the same states when it pauses, resumes and stops the thread.
        AtZero = Start
        ReviveuIntegracao = Started
        JaSuspendeuIntegracao = Pausada
        SolicitaSuspenderIntegracao = Pausar
        SolicitaTerminarIntegracao = [Stop]
        FimIntegracao = Stoped
        InicioIntegracao = Stoped
        ' The upload program (078) names the same states so.
        On_Line = Start
        Sincronizado = Started
        Supenso_Offline = Pausada
        Off_Line = Pausar
        Evento_Executando = Cancelada
        Finalizando_Programa = [Stop]
        Programa_Finalizado = Stoped
    End Enum

    ''' <summary>
    ''' Each Description is the code kept in IntegracoesAtivas.Codigo and CodigoIntegracao, and each
    ''' name builds the section names in the configuration table; descriptions must stay unique for
    ''' IsIntegracoesEnumFromDescription.
    ''' </summary>
    Public Enum enumIntegracao
        <Description("CCLC")>
        Conciliadora
        <Description("LAPP")>
        LocAPP
        <Description("WSNF")>
        WSRalsaNex
        <Description("BRFARMA")>
        SolleNix
    End Enum
#End Region

#Region "Class"
    ''' <summary>
    ''' Each public field is a persisted setting whose key is the field's name in upper case, so
    ''' adding a public field adds a setting to load and save.
    ''' </summary>
    Public Class IntegracoesAtivas
        Implements ICloneable

        ''' <summary>
        ''' Holds the handler built for this integration; it is not saved, and a reload starts with
        ''' Nothing here.
        ''' </summary>
        Public oClass As Object     ' Guarda o Objeto da Classe

        Private _Codigo As String
        Property Codigo() As String
            Get
                Return _Codigo
            End Get
            Set(ByVal value As String)
                _Codigo = value
            End Set
        End Property

        Private _Descricao As String
        Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property

        ''' <summary>
        ''' All string settings are written only when non-empty and read back as "" when absent.
        ''' </summary>
        Public Status As String
        Public URL As String
        Public URLToken As String
        Public Scope As String
        Public ClientId As String
        Public Chave As String
        Public Senha As String
        Public Token As String
        Public TokenValidade As String
        Public TokenType As String
        Public Usuario As String
        Public ProprietarioCNPJCPF As String
        Public ProprietarioEMail As String
        Public LojaResponsavelNome As String
        Public LojaResponsavelCPF As String

        ''' <summary>
        ''' Integer settings are saved only when greater than zero.
        ''' </summary>
        Public TimeOutVendas As Integer
        Public TimeOutUP As Integer         ' Em Minutos
        Public TimeOutDN As Integer         ' Em Minutos

        ''' <summary>
        ''' MemberwiseClone is shallow, so a clone shares the same handler object in oClass.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), IntegracoesAtivas)
        End Function
    End Class

    ''' <summary>
    ''' One product mapping of one integration; CodigoWelsarel identifies the mapping and becomes
    ''' the suffix of its Codigo and Modalidade keys.
    ''' </summary>
    Public Class IntegracoesDadosProdutos
        Implements ICloneable

        Public CodigoIntegracao As String
        Public DescricaoIntegracao As String
        Public Codigo As String
        Public CodigoWelsarel As String
        Public Modalidade As String

        ''' <summary>
        ''' Shallow copy; every field is a string.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return DirectCast(MemberwiseClone(), IntegracoesDadosProdutos)
        End Function
    End Class

    ''' <summary>
    ''' Dates are kept as strings; FindIndexKeyF6Datas only accepts entries with both of them
    ''' non-empty.
    ''' </summary>
    Public Class KeyF6Datas
        Public CodigoIntegracao As String
        Public DtInicio As String
        Public DtFim As String
    End Class

#End Region
End Class
