' Shared state and helpers for sales and customer credit. ConfigHost and LerEndereco fill a
' DadosHost from Dados.cfg in the working directory and from Configuracao entries. The Shared
' query functions read sales through GenericSql. GetNroVendaAberta produces "sale|client" strings
' that GetProdVenda turns into a product table, and gravaTxtProduto turns that table into text
' records. StructureManager loads the client, dependent and sub-dependent credit figures into the
' Shared oDadosCli; it must load "C" before "D" or "E". VerLim and VerVencimento read oDadosCli to
' decide whether a sale value or an overdue account can go ahead.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.ClassINI
Imports TorneRia.SFuncoes

''' <summary>
''' Mixes Shared members, which every caller shares (oDadosCli, the DataRows, the lists), with
''' instance members such as dados and the file name strings. Those instance members belong to each
''' publica object separately.
''' </summary>
Public Class publica

#Region "Declaração de variaveis"

    'Estruturas

    Public Shared oVenda As Venda

    ''' <summary>
    ''' Sale header values carried as text; jaGravou is the only non-String member.
    ''' </summary>
    Public Structure EnvDadosGeral
        Dim valorVenda As String
        Dim valorVendaPRZ As String
        Dim codLoja As String
        Dim nroVenda As String
        Dim dtaHraVda As String
        Dim codCliente As String
        Dim codDependente As String
        Dim codDepDep As String
        Dim flagComissao As String
        Dim coo As String
        Dim ccf As String
        Dim streg As String
        Dim jaGravou As Boolean
    End Structure

    ''' <summary>
    ''' One sale item, with every value, quantities and prices included, held as a String.
    ''' </summary>
    Public Structure EnvDadosProd
        Dim ns_item As String
        Dim codVend As String
        Dim codProd As String
        Dim dscProd As String
        Dim crm As String
        Dim dscCx As String
        Dim dscCx1 As String
        Dim dscCx2 As String
        Dim dscCx3 As String
        Dim qtPed As String
        Dim vlrUni As String
        Dim idMarq As String
        Dim seqFis As String
        Dim stItem As String
        Dim durProd As String
    End Structure

    ''' <summary>
    ''' Credit figures at three levels: client, dependent and the dependent's own dependent.
    ''' StructureManager stores them as text and uses "?" for a value not loaded; VerLim treats any
    ''' "?" as 0.
    ''' </summary>
    Public Structure DadosCliente
        Dim codCliente As String
        Dim codDependente As String
        Dim codDepDep As String
        Dim cliLimite As String
        Dim cliSaldo As String
        Dim cliDebito As String
        Dim cliPerctFatura As String
        Dim cliFlagLimite As String
        Dim depLimite As String
        Dim depSaldo As String
        Dim depDebito As String
        Dim depdepLimite As String
        Dim depdepSaldo As String
        Dim depdepDebito As String
    End Structure

    ''' <summary>
    ''' Filled by ConfigHost and LerEndereco. TimeOut is a String even though ConfigHost assigns it
    ''' the number 30, which Option Strict Off converts to "30".
    ''' </summary>
    Public Structure DadosHost
        Dim IP As String
        Dim DB As String
        Dim Table As String
        Dim UID As String
        Dim PassWord As String
        Dim proxy As String
        Dim proxypw As String
        Dim proxyport As String
        Dim proxyuid As String
        Dim TimeOut As String
        Dim Port As Integer
        Dim SSL As Boolean
    End Structure

    ''' <summary>
    ''' Every member is Object, so any value type can be stored without conversion.
    ''' </summary>
    Public Structure Venda
        Dim codConsumidor As Object
        Dim codCliente As Object
        Dim codLoja As Object
        Dim nroVenda As Object
        Dim dtaHraVenda As Object
    End Structure

    'Variaveis
    Public funcString As String = String.Empty.ToCharArray
    Public fileSeqString As String = String.Empty.ToCharArray
    Public fileReqString As String = String.Empty.ToCharArray
    Public fileRespString As String = String.Empty.ToCharArray
    Public envFileString As String = String.Empty.ToCharArray
    Public fileComuString As String = String.Empty.ToCharArray
    Public foxHandleString As String = String.Empty.ToCharArray
    Public errMsgString As String = String.Empty.ToCharArray
    Public FuncaoString As String = String.Empty.ToCharArray
    Public LogFile As String = String.Empty.ToCharArray
    Private FileWRKString As String = String.Empty.ToCharArray
    Private winDirString As String = String.Empty.ToCharArray
    Private SysDirString As String = String.Empty.ToCharArray
    Private oTimeSpan As TimeSpan

    '----------------------------------------

    'Classes

    'Constantes
    Public Shared sCodCliente As String = String.Empty.ToCharArray
    Public Shared sCodDependente As String = String.Empty.ToCharArray
    Public Shared sCodDepDep As String = String.Empty.ToCharArray
    Public Shared sFuncao As String = String.Empty.ToCharArray
    Public Shared dateDe As DateTime
    Public Shared dateAte As DateTime
    Public Shared sDirLogSis As String = String.Empty.ToCharArray

    'DataRows
    Public Shared oCliDataRow As DataRow = Nothing
    ''' <summary>
    ''' The one credit structure for the whole process. StructureManager writes it and VerLim and
    ''' VerVencimento read it, so loading a new client changes what every later check sees.
    ''' </summary>
    Public Shared oDadosCli As DadosCliente
    Public objDataRowCliGlobal As DataRow = Nothing

    ''' <summary>
    ''' oCliDataRow, not this row, is what StructureManager reads for COD_TIPO_CLIENTE when it loads
    ''' a dependent.
    ''' </summary>
    Public Shared oDepDataRow As DataRow = Nothing
    Public objDataRowDepGlobal As DataRow = Nothing

    Public Shared oDepDepDataRow As DataRow = Nothing
    Public Shared oDepDepDataTable As DataTable = Nothing
    Public objDataRowDepDepGlobal As DataRow = Nothing

    Public Shared oForDataRow As DataRow = Nothing

    'FILES IMPORTACAO EXPORTACAO
    Public Shared vendaStringList As New List(Of String)
    ''' <summary>
    ''' GravaVendaTitulo takes parameters with this same name and the sale list's name, and those
    ''' parameters hide the Shared lists inside it.
    ''' </summary>
    Public Shared tituloStringList As New List(Of String)

    'SFILE
    Private osFile As New SFiles

    Private oData As New Auxiliares.Data()
    Private oFuncao As New SFuncoes()
    '----------------------------------------

    Public Shared oTipoCliente As tipoClienteEnum

    Public dados As DadosHost

    Public DadosGerais As EnvDadosGeral
    Public DadosProd As EnvDadosProd

    ''' <summary>
    ''' Defaults are set first, so any key that VarIni or Configuracao leaves untouched keeps them.
    ''' Both branches read the same "Online" keys from Dados.cfg. They differ only in the
    ''' Configuracao section ("Conexao" or "Convenio"), and only the "O" branch also passes the port
    ''' text to a "Port" entry. Returns False after showing a message box on any exception, or when
    ''' required fields stay empty after the configuration program runs.
    ''' </summary>
    Public Function ConfigHost(ByRef dadosHost As DadosHost, Optional ByVal cConvenio As Char = "O"c) As Boolean

        Dim ArqString As String = String.Empty.ToCharArray
        Dim retString As String = String.Empty.ToCharArray
        Dim sSSL As String = String.Empty.ToCharArray

        Try

            retString = ""
            ' CurDir is the process's current directory, not the executable's folder, so the file
            ' found depends on how the program was started.
            ArqString = CurDir() & "\Dados.cfg"
            dadosHost.IP = "."
            dadosHost.DB = String.Empty
            dadosHost.Table = String.Empty
            dadosHost.UID = String.Empty
            dadosHost.PassWord = String.Empty
            dadosHost.proxy = String.Empty
            dadosHost.proxyport = String.Empty
            dadosHost.proxypw = String.Empty
            dadosHost.proxyuid = String.Empty
            ' Stored as the text "30" because TimeOut is a String.
            dadosHost.TimeOut = 30

            ' Only "O" selects the "Conexao" section; every other character, whatever its value,
            ' takes the "Convenio" branch.
            If cConvenio = "O" Then

                objINI.VarIni("Online", "IP", dadosHost.IP, ArqString, "RW")
                objINI.VarIni("Online", "Porta", retString, ArqString, "RW")
                objINI.VarIni("Online", "Senha", dadosHost.PassWord, ArqString, "RW")
                objINI.VarIni("Online", "User", dadosHost.UID, ArqString, "RW")
                objINI.VarIni("Online", "Banco", dadosHost.DB, ArqString, "RW")

                ' Empty values are not passed to Cript, so a missing key stays empty and the check
                ' further down can detect it.
                If dadosHost.IP <> String.Empty Then
                    dadosHost.IP = objAUX.Cript(dadosHost.IP, "X")
                End If

                If retString <> String.Empty Then
                    retString = objAUX.Cript(retString, "X")
                End If

                If dadosHost.PassWord <> String.Empty Then
                    dadosHost.PassWord = objAUX.Cript(dadosHost.PassWord, "X")
                End If

                If dadosHost.UID <> String.Empty Then
                    dadosHost.UID = objAUX.Cript(dadosHost.UID, "X")
                End If

                If dadosHost.DB <> String.Empty Then
                    dadosHost.DB = objAUX.Cript(dadosHost.DB, "X")
                End If

                ' retString has already been through Cript at this point, so the "Port" entry
                ' receives the transformed port text.
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Port", retString, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy", dadosHost.proxy, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-Port", dadosHost.proxyport, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-PWD", dadosHost.proxypw, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-UID", dadosHost.proxyuid, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Time-Out", dadosHost.TimeOut, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                ' sSSL starts empty, so SSL ends True only when this call leaves exactly "S" in
                ' it.
                Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "SSL", sSSL, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                dadosHost.SSL = (sSSL = "S")
            Else

                objINI.VarIni("Online", "IP", dadosHost.IP, ArqString, "RW")
                objINI.VarIni("Online", "Porta", retString, ArqString, "RW")
                objINI.VarIni("Online", "Senha", dadosHost.PassWord, ArqString, "RW")
                objINI.VarIni("Online", "User", dadosHost.UID, ArqString, "RW")
                objINI.VarIni("Online", "Banco", dadosHost.DB, ArqString, "RW")

                If dadosHost.IP <> String.Empty Then
                    dadosHost.IP = objAUX.Cript(dadosHost.IP, "X")
                End If

                If retString <> String.Empty Then
                    retString = objAUX.Cript(retString, "X")
                End If

                If dadosHost.PassWord <> String.Empty Then
                    dadosHost.PassWord = objAUX.Cript(dadosHost.PassWord, "X")
                End If

                If dadosHost.UID <> String.Empty Then
                    dadosHost.UID = objAUX.Cript(dadosHost.UID, "X")
                End If

                If dadosHost.DB <> String.Empty Then
                    dadosHost.DB = objAUX.Cript(dadosHost.DB, "X")
                End If

                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "Proxy", dadosHost.proxy, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "Proxy-Port", dadosHost.proxyport, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "Proxy-PWD", dadosHost.proxypw, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "Proxy-UID", dadosHost.proxyuid, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "Time-Out", dadosHost.TimeOut, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                Almevik.ProPublicas.Configuracao(Nothing, "Convenio", "SSL", sSSL, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "RW")
                dadosHost.SSL = (sSSL = "S")
            End If

            ' Port is only assigned here, to 0 when no port text was read, otherwise to the port
            ' text read.
            If retString = String.Empty Then
                dadosHost.Port = 0
            Else
                ' CInt throws on non-numeric text. The Catch then shows the message and returns
                ' False. Text "1433" gives Port 1433.
                dadosHost.Port = CInt(retString)
            End If

            ' The relative name is resolved against the current directory, the same one used for
            ' Dados.cfg.
            If System.IO.File.Exists("ClienNetConfig.exe") Then
                ' IP and DB are trimmed before the test but UID and PassWord are not, so a
                ' blank-spaces password counts as filled.
                If dadosHost.IP.Trim = "" Or dadosHost.DB.Trim = "" Or dadosHost.UID = "" Or dadosHost.PassWord = "" Then
                    ' Wait is True with timeout -1, so this call blocks until the configuration
                    ' program exits; the values are then read again afterwards.
                    Shell("ClienNetConfig.exe", AppWinStyle.NormalFocus, True, -1)
                    ' LerEndereco reads the "Cliente" section, not "Online", and does not pass the
                    ' values through Cript.
                    If LerEndereco(dadosHost) Then
                        ' The values read from the "Cliente" section are kept, and this call
                        ' goes on to return True.
                    Else
                        MessageBox.Show("Necessário Configurar Endereço IP !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ConfigHost", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

#End Region

#Region "DADOS DA VENDA E SALDOS"

    ''' <summary>
    ''' Returns True only when the query returns at least one row and that first row has a non-null
    ''' DATA_VENDA. Otherwise dtUltCpa is left as the caller passed it. VerVencimento relies on this
    ''' when a client has no due date.
    ''' </summary>
    Public Shared Function GetDtaUltCpa(ByVal codCliente As String, ByRef dtUltCpa As DateTime) As Boolean
        Dim oADOClass As New GenericSql
        Dim oCmd As New GenericCommand

        Dim tbl As New DataTable
        Dim sqlString As String = String.Empty.ToCharArray


        GetDtaUltCpa = False
        sqlString = ComandoTxt.Ultima_Compra()

        Try
            With oCmd
                .Connection = GenericCommand.GenericConnection
                .CommandText = sqlString
                With .Parameters
                    ' The client code is the only caller-supplied value; the status and flag are
                    ' fixed literals bound as parameters.
                    .AddWithValue("@CODCLIENTE", codCliente)
                    .AddWithValue("@STSVENDA", "A")
                    .AddWithValue("@FLAGFATURAVEL", "S")
                End With

            End With

            If oADOClass.GenericReadSql(tbl, oCmd, "VENDA", Nothing, True) Then
                If tbl.Rows.Count > 0 Then
                    ' A null date counts as "no purchase", the same as an empty result.
                    If tbl.Rows(0).Item("DATA_VENDA") IsNot DBNull.Value Then

                        dtUltCpa = tbl.Rows(0).Item("DATA_VENDA")

                        GetDtaUltCpa = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GetDtaUltCpa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GetDtaUltCpa = False
        End Try
    End Function

    ''' <summary>
    ''' Appends to oLista without clearing it, so calling twice with one list yields duplicates.
    ''' Returns True whenever the read succeeds, even with zero rows.
    ''' </summary>
    Public Shared Function GetNroVendaAberta(ByRef oLista As List(Of String), ByVal codCliente As String) As Boolean
        Dim ind As Integer
        Dim oADOClass As New GenericSql
        Dim oCmd As New GenericCommand
        Dim tbl As New DataTable
        Dim sqlString As String = String.Empty.ToCharArray

        GetNroVendaAberta = False

        Try
            sqlString = ComandoTxt.Venda_Aberta()
            With oCmd
                .Connection = GenericCommand.GenericConnection
                .CommandText = sqlString
                .Parameters.AddWithValue("@codCliente", codCliente)
                .Parameters.AddWithValue("@stsVenda", "A")
            End With

            If oADOClass.GenericReadSql(tbl, oCmd, "Vendas", Nothing, True) Then
                For ind = 0 To tbl.Rows.Count - 1
                    ' Each entry is "NRO_VENDA|COD_CLIENTE", for example "1520|87". GetProdVenda
                    ' splits on "|" to get field 1 and field 2.
                    oLista.Add(tbl.Rows(ind).Item("NRO_VENDA") & "|" & tbl.Rows(ind).Item("COD_CLIENTE"))
                Next
                GetNroVendaAberta = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GetNroVendaAberta", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds one OR clause with a numbered parameter per sale. An empty list leaves whereString
    ''' empty, so no query runs and the result is False.
    ''' </summary>
    Public Shared Function GetProdVenda(ByVal oLista As List(Of String), ByRef oTable As DataTable) As Boolean
        Dim oADOClass As New GenericSql
        Dim oCmd As New GenericCommand
        Dim oSString As New SStrings

        Dim itemVenda As String = String.Empty.ToCharArray
        Dim sqlString As String = String.Empty.ToCharArray
        Dim whereString As String = String.Empty.ToCharArray
        Dim ind As Integer

        GetProdVenda = False

        Try
            For Each itemVenda In oLista
                If whereString <> String.Empty Then
                    whereString += " OR "
                End If
                ' Str gives a leading space for non-negative numbers, which Trim removes. For
                ' {"10|7","11|7"} the clause is "NRO_VENDA=@nroVenda0 OR NRO_VENDA=@nroVenda1",
                ' bound to 10 and 11.
                whereString += "NRO_VENDA=@nroVenda" & Trim(Str(ind))
                oCmd.Parameters.AddWithValue("@nroVenda" & Trim(Str(ind)), Trim(oSString.RetString(itemVenda, "|", 1)))
                ind += 1
            Next


            If whereString <> String.Empty Then
                sqlString = ComandoTxt.Produto_Venda(whereString)
                ' itemVenda still holds the last list entry after the loop, so the client code
                ' comes from that entry only. All entries are expected to share one client.
                oCmd.Parameters.AddWithValue("@codCliente", Trim(oSString.RetString(itemVenda, "|", 2)))

                With oCmd
                    .Connection = GenericCommand.GenericConnection
                    .CommandText = sqlString
                End With

                If oADOClass.GenericReadSql(oTable, oCmd, "PRODUTOS", Nothing, True) Then
                    GetProdVenda = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GetProdVenda", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

#End Region

#Region "ARQUIVOS TXT"

    ''' <summary>
    ''' Any non-Nothing string, including "", is returned unchanged; only Nothing falls back to
    ''' sDefault.
    ''' </summary>
    Public Function GetValuecbo(ByVal sConteudo As String, Optional ByVal sDefault As Object = "") As Object
        Try
            Return IIf(sConteudo IsNot Nothing, sConteudo, sDefault)
        Catch ex As Exception
            Return sDefault
        End Try
    End Function

    ''' <summary>
    ''' Writes one record per product row of the given sales through AddInTxt into sTextoADD, each
    ''' ending with a tp300_999 entry. Returns True after the loop. If GetProdVenda fails or any
    ''' exception occurs (which is caught and ignored), the function ends without Return and gives
    ''' False.
    ''' </summary>
    Public Function gravaTxtProduto(ByVal oNroVenda As List(Of String), Optional ByVal lVendaList As List(Of String) = Nothing) As Boolean
        Dim vlrDesc As Decimal = 0
        Dim dataString As String = String.Empty.ToCharArray
        Dim itemString As Integer
        Dim auxString As String = String.Empty.ToCharArray
        Dim valorString As String = String.Empty.ToCharArray
        Dim qtdString As String = String.Empty.ToCharArray
        Dim produtoString As String = String.Empty.ToCharArray
        Dim tblProduto As New DataTable

        Try

            If GetProdVenda(oNroVenda, tblProduto) Then
                For itemString = 0 To tblProduto.Rows.Count - 1
                    With tblProduto.Rows(itemString)

                        dataString = CStr(GetValueDBNull(.Item("DTA_HRA_VENDA"), Nothing))
                        If dataString <> Nothing Then
                            ' A null sale date becomes an empty field instead of a formatted one.
                            dataString = FormatarData(dataString, "aaaammdd")
                        Else
                            dataString = ""
                        End If

                        ' Sums the cashier discount and the three other discount columns. A DBNull
                        ' in any of them throws, which ends the method with False.
                        vlrDesc = .Item("VLR_DESC_CAIXA") + .Item("VLR_DESC_1") + .Item("VLR_DESC_2") + .Item("VLR_DESC_3")

                        ' Products whose sale number is in lVendaList get a "* " prefix before the
                        ' product code, marking which sales they came from.
                        If lVendaList IsNot Nothing AndAlso lVendaList.Contains(.Item("NRO_VENDA")) Then
                            produtoString = "* " & GetValueDBNull(.Item("COD_PRODUTO"), String.Empty)
                        Else
                            produtoString = GetValueDBNull(.Item("COD_PRODUTO"), String.Empty)
                        End If

                        ' Str always uses "." as the decimal separator whatever the culture, so
                        ' Str(12.5) gives "12.5" before FormatDec. Removing commas afterwards
                        ' turns a formatted "12,50" into "1250", that is, an implied two-decimal
                        ' field.
                        auxString = objAUX.FormatDec(Trim(Str(vlrDesc)), 2, True).Replace(",", String.Empty)
                        valorString = objAUX.FormatDec(Trim(Str(.Item("VLR_ITEM"))), 2, True).Replace(",", String.Empty)
                        qtdString = objAUX.FormatDec(Trim(Str(.Item("QTD_PEDIDO"))), 2, True).Replace(",", String.Empty)

                        AddInTxt(sTextoADD, clienteEnum.tp300_000, dataString)
                        AddInTxt(sTextoADD, clienteEnum.tp300_003, produtoString)
                        AddInTxt(sTextoADD, clienteEnum.tp300_004, GetValueDBNull(.Item("DSC_PRODUTO"), Nothing))
                        AddInTxt(sTextoADD, clienteEnum.tp300_005, auxString)
                        AddInTxt(sTextoADD, clienteEnum.tp300_010, qtdString)
                        AddInTxt(sTextoADD, clienteEnum.tp300_011, valorString)
                        AddInTxt(sTextoADD, clienteEnum.tp300_016, GetValueDBNull(.Item("NRO_VENDA"), Nothing))
                        AddInTxt(sTextoADD, clienteEnum.tp300_999, "")

                    End With
                Next
                Return True
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends two lines to fileRespString, which must be set beforehand. The first line is
    ''' "026-000=" followed by each sale and a ";", so {"A","B"} gives "026-000=A;B;". The second
    ''' uses "027-000=" with the titles. An empty list still writes the bare prefix. There is no
    ''' Try, so errors from opening or writing reach the caller.
    ''' </summary>
    Public Function GravaVendaTitulo(ByVal vendaStringList As List(Of String), ByVal tituloStringList As List(Of String)) As Boolean
        Dim FWAString As FileStream = Nothing
        Dim FWString As String = String.Empty.ToCharArray
        Dim codRedeString As String = String.Empty.ToCharArray
        Dim retString As String = String.Empty.ToCharArray


        osFile.AbrirArquivo(fileRespString, FWAString, 10000, True)

        ' Seeking to the end makes each call add to the file instead of overwriting earlier lines.
        FWAString.Seek(0, SeekOrigin.End)

        codRedeString = "026-000="
        retString = String.Empty

        For Each retString In vendaStringList
            FWString &= retString & ";"

        Next

        osFile.AddText(FWAString, codRedeString & FWString)

        retString = String.Empty
        FWString = String.Empty

        codRedeString = "027-000="

        For Each retString In tituloStringList
            FWString &= retString & ";"
        Next

        osFile.AddText(FWAString, codRedeString & FWString)

        FWAString.Flush()
        FWAString.Close()
        FWAString.Dispose()
        Return True
    End Function

#End Region

#Region "PROCESSOS E DIRETORIOS"

    Public Sub LerDiretorio(ByRef dirString() As String, ByVal pathString As String, Optional ByVal fileString As String = "*.*")
        Try
            ' Any failure, such as a missing directory, yields Nothing rather than an empty array,
            ' so callers must test for Nothing.
            dirString = Directory.GetFiles(pathString, fileString)
        Catch ex As Exception
            dirString = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Has no As clause, so the result is a Boolean boxed in Object. Returns True only when IP, DB,
    ''' PassWord and UID are all non-empty after reading. Any exception gives False.
    ''' </summary>
    Public Function LerEndereco(ByRef dadosHost As DadosHost)
        Dim ArquivoNumerico As String = CurDir() & "\Dados.cfg"

        ' Seeded from the current SSL flag, so SSL keeps its earlier value if the read leaves sSSL
        ' as it was.
        Dim sSSL As String = If(dadosHost.SSL, "S", "N")


        Try
            objINI.VarIni("Cliente", "IP", dadosHost.IP, ArquivoNumerico, "R")
            objINI.VarIni("Cliente", "Senha", dadosHost.PassWord, ArquivoNumerico, "R")
            objINI.VarIni("Cliente", "User", dadosHost.UID, ArquivoNumerico, "R")
            objINI.VarIni("Cliente", "Banco", dadosHost.DB, ArquivoNumerico, "R")

            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy", dadosHost.proxy, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-Port", dadosHost.proxyport, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-PWD", dadosHost.proxypw, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Proxy-UID", dadosHost.proxyuid, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "Time-Out", dadosHost.TimeOut, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            Almevik.ProPublicas.Configuracao(Nothing, "Conexao", "SSL", sSSL, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, String.Empty, Almevik.ProPublicas.sCodLoja, TipoConexao.Offline, "R")
            dadosHost.SSL = (sSSL = "S")

            If dadosHost.IP <> "" AndAlso dadosHost.IP <> String.Empty AndAlso dadosHost.DB <> "" AndAlso dadosHost.DB <> String.Empty AndAlso dadosHost.PassWord <> "" AndAlso dadosHost.PassWord <> String.Empty AndAlso dadosHost.UID <> "" AndAlso dadosHost.UID <> String.Empty Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns True as soon as any process with the same name but a different Id exists, meaning
    ''' another copy of this program is running.
    ''' </summary>
    Public Function runningprocesses() As Boolean
        Dim currentProcess As Process = Process.GetCurrentProcess
        Dim otherProcess As New Process

        For Each otherProcess In Process.GetProcessesByName(currentProcess.ProcessName)
            If (otherProcess.Id = currentProcess.Id) Then
            Else
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' modeChar "I" loads one level from oDatarow (tpChar C client, D dependent, E sub-dependent),
    ''' "E" resets that level to "?", and "L" resets all levels. Any failure is rethrown with the
    ''' "TORNERIA - StructureManager" prefix.
    ''' </summary>
    Sub StructureManager(ByVal modeChar As Char, Optional ByVal tpChar As Char = Nothing, Optional ByRef oDatarow As DataRow = Nothing)
        Try
            Select Case modeChar
                Case "I"
                    Select Case tpChar
                        Case "C"
                            ' A null column becomes "0" (or "N" for the flag). An "N" flag later
                            ' makes VerLim return 100 without checking limits.
                            oDadosCli.codCliente = CStr(GetValueDBNull(oDatarow.Item("COD_CLIENTE"), 0))
                            oDadosCli.cliLimite = CStr(GetValueDBNull(oDatarow.Item("VLR_LIMITE_CREDITO"), 0))
                            oDadosCli.cliPerctFatura = CStr(GetValueDBNull(oDatarow.Item("PERCT_FATURA"), 0))
                            oDadosCli.cliFlagLimite = CStr(GetValueDBNull(oDatarow.Item("FLAG_LIMITE_CREDITO"), "N"))
                            ' Val reads the limit text as a number for the balance call, and
                            ' cliDebito and cliSaldo are passed into the call.
                            Diversos.GetDebitoSaldoCliente(oDadosCli.codCliente, CDec(Val(oDadosCli.cliLimite)), oDadosCli.cliDebito, oDadosCli.cliSaldo, GenericCommand.GenericConnection)
                        Case "D"
                            oDadosCli.codDependente = CStr(GetValueDBNull(oDatarow.Item("COD_CONSUMIDOR"), 0))
                            oDadosCli.depLimite = CStr(GetValueDBNull(oDatarow.Item("VLR_LIMITE"), 0))
                            oDadosCli.depSaldo = 0
                            oDadosCli.depDebito = 0
                            ' Reads the Shared oCliDataRow and oDadosCli.codCliente, so the client
                            ' must be loaded with "C" first; otherwise the failure is rethrown
                            ' with the prefix. The last argument is True unless COD_TIPO_CLIENTE
                            ' is "4".
                            Diversos.GetDebitoSaldoDependente(oDadosCli.codCliente, oDadosCli.codDependente, oDadosCli.depLimite, oDadosCli.depDebito, oDadosCli.depSaldo, GenericCommand.GenericConnection, oCliDataRow("COD_TIPO_CLIENTE").ToString() <> "4")
                        Case "E"
                            oDadosCli.codDepDep = CStr(GetValueDBNull(oDatarow.Item("COD_CONSUMIDOR"), 0))
                            oDadosCli.depdepLimite = CStr(GetValueDBNull(oDatarow.Item("VLR_LIMITE"), 0))
                            oDadosCli.depdepSaldo = 0
                            oDadosCli.depdepDebito = 0
                            Diversos.GetDebitoSaldoDependente(oDadosCli.codCliente, oDadosCli.codDepDep, oDadosCli.depdepLimite, oDadosCli.depdepDebito, oDadosCli.depdepSaldo, GenericCommand.GenericConnection, oCliDataRow("COD_TIPO_CLIENTE").ToString() <> "4")
                    End Select
                ' Resets only the chosen level. Resetting "C" leaves cliFlagLimite as it was.
                Case "E"
                    Select Case tpChar
                        Case "C"
                            oDadosCli.codCliente = "?"
                            oDadosCli.cliLimite = "?"
                            oDadosCli.cliSaldo = "?"
                            oDadosCli.cliDebito = "?"
                            oDadosCli.cliPerctFatura = "?"
                        Case "D"
                            oDadosCli.codDependente = "?"
                            oDadosCli.depLimite = "?"
                            oDadosCli.depSaldo = "?"
                            oDadosCli.depDebito = "?"
                        Case "E"
                            oDadosCli.codDepDep = "?"
                            oDadosCli.depdepLimite = "?"
                            oDadosCli.depdepSaldo = "?"
                            oDadosCli.depdepDebito = "?"
                    End Select
                ' cliFlagLimite is not reset here either. After "L" with flag "S", VerLim sees
                ' every limit as "?", treats it as 0, and returns -1.
                Case "L"
                    oDadosCli.codCliente = "?"
                    oDadosCli.cliLimite = "?"
                    oDadosCli.cliSaldo = "?"
                    oDadosCli.cliDebito = "?"
                    oDadosCli.cliPerctFatura = "?"
                    oDadosCli.codDependente = "?"
                    oDadosCli.depLimite = "?"
                    oDadosCli.depSaldo = "?"
                    oDadosCli.depDebito = "?"
                    oDadosCli.codDepDep = "?"
                    oDadosCli.depdepLimite = "?"
                    oDadosCli.depdepSaldo = "?"
                    oDadosCli.depdepDebito = "?"
            End Select
        Catch ex As Exception
            Throw New Exception("TORNERIA - StructureManager" & vbNewLine & ex.Message)
        End Try
    End Sub

    'Função que retorna saldo do Cliente
    Public Function VerificarLimiteCliente(ByVal sldDec As Decimal, ByVal debDec As Decimal, ByVal limDec As Decimal, ByVal valorVenda As Decimal, ByRef msgErro As String) As Decimal

        If limDec = 0 Then
            msgErro = "Valor do Limite do Cliente igual a 0,00!"
            Return -1
        ElseIf sldDec - valorVenda >= 0 Then
            Return sldDec - valorVenda
        Else
            msgErro = "Valor de Venda Supera Limite do Cliente!"
            Return sldDec - valorVenda
        End If
    End Function

    'Função que retorna saldo do Dependente e verifica seu saldo e do cliente
    Public Function VerificarLimiteDependente(ByVal sldDecDep As Decimal, ByVal debDecDep As Decimal, ByVal limDecDep As Decimal, _
                                               ByVal sldDecCli As Decimal, ByVal debDecCli As Decimal, ByVal limDecCli As Decimal, ByVal valorVenda As Decimal, ByRef msgErro As String) As Decimal

        'Verifica Saldo do Dependente do Cliente
        If limDecDep = 0 Then
            msgErro = "Valor do Limite de Dependente igual a 0,00!"
            Return -1
        ElseIf sldDecDep - valorVenda >= 0 Then

            'Verifica Saldo do Cliente
            Return VerificarLimiteCliente(sldDecCli, debDecCli, limDecCli, valorVenda, msgErro)
        Else
            msgErro = "Valor de Venda Supera Limite do Dependente!"
            Return sldDecDep - valorVenda
        End If
    End Function

    'Função que retorna saldo do DepDependente e verifica seu saldo, saldo do Dependente e do cliente
    Public Function VerificarLimiteDepDependente(ByVal sldDecDepDep As Decimal, ByVal debDecDepDep As Decimal, ByVal limDecDepDep As Decimal, _
                                                  ByVal sldDecDep As Decimal, ByVal debDecDep As Decimal, ByVal limDecDep As Decimal, _
                                               ByVal sldDecCli As Decimal, ByVal debDecCli As Decimal, ByVal limDecCli As Decimal, ByVal valorVenda As Decimal, ByRef msgErro As String) As Decimal

        'Verifica Saldo do DepDependente do Cliente
        If limDecDepDep = 0 Then
            msgErro = "Valor do Limite do Dependente do Dependente igual a 0,00!"
            Return -1
        ElseIf sldDecDepDep - valorVenda >= 0 Then

            'Verifica Saldo do Dependente do Cliente
            Return VerificarLimiteDependente(sldDecDep, debDecDep, limDecDep, sldDecCli, debDecCli, limDecCli, valorVenda, msgErro)
        Else
            msgErro = "Valor de Venda Supera Limite do Dependente do Dependente!"
            Return sldDecDepDep - valorVenda
        End If
    End Function

    ''' <summary>
    ''' Returns 100 when the client's flag is not "S". Otherwise it returns the result of the limit
    ''' chain chosen by tpChar ("C", "D" or "E"). Any other tpChar with flag "S" falls out of the
    ''' Select and returns the default 0.
    ''' </summary>
    Function VerLim(ByVal tpChar As Char, ByVal valorVenda As Decimal, ByRef msgErro As String) As Decimal

        Try
            With oDadosCli
                ' Replacing Nothing with "?" keeps the "<> "?"" tests and the Replace calls below
                ' from failing on a structure that was never loaded.
                If .cliDebito Is Nothing Then oDadosCli.cliDebito = "?"
                If .cliFlagLimite Is Nothing Then oDadosCli.cliFlagLimite = "?"
                If .cliLimite Is Nothing Then oDadosCli.cliLimite = "?"
                If .cliPerctFatura Is Nothing Then .cliPerctFatura = "?"
                If .cliSaldo Is Nothing Then .cliSaldo = "?"
                If .codCliente Is Nothing Then .codCliente = "?"
                If .codDepDep Is Nothing Then .codDepDep = "?"
                If .codDependente Is Nothing Then .codDependente = "?"
                If .depDebito Is Nothing Then .depDebito = "?"
                If .depdepDebito Is Nothing Then .depdepDebito = "?"
                If .depdepLimite Is Nothing Then .depdepLimite = "?"
                If .depdepSaldo Is Nothing Then .depdepSaldo = "?"
                If .depLimite Is Nothing Then .depLimite = "?"
                If .depSaldo Is Nothing Then .depSaldo = "?"
            End With

            If oDadosCli.cliFlagLimite = "S" Then
                'Se o cliente tem NAO LIMITE vai verificar o Saldo do Cliente
                Select Case tpChar
                    Case "C"
                        ' Commas become dots because Val reads only "." as a decimal point, so
                        ' "1234,56" is read as 1234.56. Any "?" becomes 0, which for a limit leads
                        ' to the -1 result.
                        Return VerificarLimiteCliente(IIf(oDadosCli.cliSaldo <> "?", Val(oDadosCli.cliSaldo.Replace(",", ".")), 0), IIf(oDadosCli.cliDebito <> "?", Val(oDadosCli.cliDebito.Replace(",", ".")), 0), IIf(oDadosCli.cliLimite <> "?", Val(oDadosCli.cliLimite.Replace(",", ".")), 0), valorVenda, msgErro)
                    Case "D"
                        Return VerificarLimiteDependente(IIf(oDadosCli.depSaldo <> "?", Val(oDadosCli.depSaldo.Replace(",", ".")), 0), IIf(oDadosCli.depDebito <> "?", Val(oDadosCli.depDebito.Replace(",", ".")), 0), IIf(oDadosCli.depLimite <> "?", Val(oDadosCli.depLimite.Replace(",", ".")), 0), IIf(oDadosCli.cliSaldo <> "?", Val(oDadosCli.cliSaldo.Replace(",", ".")), 0), IIf(oDadosCli.cliDebito <> "?", Val(oDadosCli.cliDebito.Replace(",", ".")), 0), IIf(oDadosCli.cliLimite <> "?", Val(oDadosCli.cliLimite.Replace(",", ".")), 0), valorVenda, msgErro)
                    Case "E"
                        Return VerificarLimiteDepDependente(IIf(oDadosCli.depdepSaldo <> "?", Val(oDadosCli.depdepSaldo.Replace(",", ".")), 0), IIf(oDadosCli.depdepDebito <> "?", Val(oDadosCli.depdepDebito.Replace(",", ".")), 0), IIf(oDadosCli.depdepLimite <> "?", Val(oDadosCli.depdepLimite.Replace(",", ".")), 0), IIf(oDadosCli.depSaldo <> "?", Val(oDadosCli.depSaldo.Replace(",", ".")), 0), IIf(oDadosCli.depDebito <> "?", Val(oDadosCli.depDebito.Replace(",", ".")), 0), IIf(oDadosCli.depLimite <> "?", Val(oDadosCli.depLimite.Replace(",", ".")), 0), IIf(oDadosCli.cliSaldo <> "?", Val(oDadosCli.cliSaldo.Replace(",", ".")), 0), IIf(oDadosCli.cliDebito <> "?", Val(oDadosCli.cliDebito.Replace(",", ".")), 0), IIf(oDadosCli.cliLimite <> "?", Val(oDadosCli.cliLimite.Replace(",", ".")), 0), valorVenda, msgErro)
                End Select
            Else
                Return 100
            End If

        Catch ex As Exception
            Throw New Exception("VerLim" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when not overdue. When overdue it returns False, or, if bMostraMSG is set, the
    ''' result of an authorization prompt; dtDiasAtraso then receives the delay as a TimeSpan. The
    ''' culture is switched with "A" for the comparison and restored with "V" in Finally, even when
    ''' an exception occurs.
    ''' </summary>
    Public Shared Function VerVencimento(ByVal codCliente As String, ByVal dtVenc As Date, ByVal nrCarencia As Integer, ByVal dtFatat As Date, ByVal bMostraMSG As Boolean, ByVal sUsuario As String, ByVal sLoja As String, Optional ByRef dtDiasAtraso As Object = Nothing) As Boolean
        Dim dtVcto As DateTime = Nothing
        Dim dtUltimaCompra As DateTime = Nothing
        Dim oData As New Auxiliares.Data
        Dim bPediuAutorizacao As Boolean = False

        Dim ofData As New Auxiliares.Data()


        'Se estiver vencida ou tiver débito pendente pede autorizacao
        Try
            oData.CultureChange("A")

            'Carrega a dta de vencimento para comparar com dta do servidor
            If dtVenc <> Nothing Then
                dtVcto = dtVenc.AddDays(nrCarencia)
                bPediuAutorizacao = True
            Else
                'Se a CA tem carencia de dias e o cliente nao tem vencimento cadastrado verifica qual a utlima compra e nao 
                'apos ultimo vencimento
                If nrCarencia > 0 AndAlso GetDtaUltCpa(codCliente, dtUltimaCompra) Then
                    dtVcto = dtUltimaCompra.AddDays(nrCarencia)
                Else
                    dtVcto = dtFatat
                End If
            End If

            'Verifica se já venceu
            If dtVcto < dtFatat Then
                ' The due date goes through DToC and Date.Parse before subtracting. Against a
                ' reference on day 20, a due date of day 15 gives 5 days.
                dtDiasAtraso = dtFatat - Date.Parse(oData.DToC(dtVcto))
                VerVencimento = False

                If bMostraMSG Then
                    ' A registered due date with zero client debt asks for the "V" authorization;
                    ' any other case asks for the "L" one. CDbl throws if cliDebito is "?", and
                    ' the Catch rethrows that as a VerVencimento error.
                    If bPediuAutorizacao AndAlso CDbl(oDadosCli.cliDebito) = 0 Then
                        VerVencimento = AutorizarDataVencida(sUsuario, sLoja, True, "V")
                    Else
                        VerVencimento = AutorizarDebitosVencidos(sUsuario, sLoja, True, "L")
                    End If
                End If

            Else
                VerVencimento = True
            End If

        Catch ex As Exception
            Throw New Exception("VerVencimento" & ex.Message)

        Finally
            oData.CultureChange("V")
        End Try
    End Function

End Class
