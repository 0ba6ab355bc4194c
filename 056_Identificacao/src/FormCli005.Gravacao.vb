' Sets up the client identification form when it is first shown and copies reference and consumer
' data from a remote connection into a local one. The Shown handler picks a local or remote
' connection from Clien.ini and _sOnline, then connects. It loads store settings and either clears
' the form for a new entry or fills it from the shared client and dependent rows. Each Gravar
' routine reads a whole remote table and replays its rows as parameterized inserts on the local
' connection, reusing one command object. The lookup tables for client, discount and observation
' types are instead seeded with fixed codes and descriptions.
Imports Conexao
Imports TorneRia.Diversos
Imports TorneRia.publica
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once, when the form is first displayed. All setup sits in Try, so an error shows a
    ''' message box, but the Finally block still decides between an empty form and one filled from
    ''' oCliDataRow.
    ''' </summary>
    Private Sub FormCli005_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim sNomeWinDir As String = New String(String.Empty)
        Dim strPathDebugIni As String = New String(String.Empty)

        Try

            ' Defaults set before the reads below, so online mode and balance display stay "S"
            ' unless the INI or configuration replaces them.
            sIniOnline = "S"
            sSaldo = "S"

            ' Client code entry stays disabled during setup; the Finally block re-enables it only
            ' on the new-client path.
            _bNovoCliente = False
            clienteTextBox.Enabled = False

            ' All three combos share one owner-draw handler, so a change to ComboBoxDrawItem
            ' affects each of them.
            AddHandler ufComboBox.DrawItem, AddressOf ComboBoxDrawItem
            AddHandler grupoComboBox.DrawItem, AddressOf ComboBoxDrawItem
            AddHandler setorComboBox.DrawItem, AddressOf ComboBoxDrawItem

            ' The Path key is read only when debug.ini exists in the current directory; otherwise
            ' strPathDebugIni stays empty and falls back to CurDir() below.
            If System.IO.File.Exists(CurDir() & "\debug.ini") Then
                objINI.VarIni("Geral", "Path", strPathDebugIni, CurDir() & "\debug.ini", "R")
            End If


            If IO.File.Exists("c:\Debug.cfg") Then IO.File.Delete("c:\Debug.cfg")

            If strPathDebugIni = String.Empty Then
                strPathDebugIni = CurDir()

            End If

            ' The Windows directory is looked up only while sWinDir is still empty, so a value
            ' from an earlier call is kept.
            If sWinDir = String.Empty Then
                objAUX.GetWindowsDir(sWinDir, "")
            End If

            objAUX.AjeitaPath(sWinDir, "\")

            'Verifica se é On-Line        
            objINI.VarIni("Geral", "OnLine", sIniOnline, CurDir() & "\Clien.ini", "RW")

            ' Any value other than "N" selects remote, unless _sOnline is "1". Example: OnLine=S
            ' with _sOnline "1" gives ConexaoLocal; OnLine=N always gives ConexaoLocal.
            If sIniOnline <> "N" Then
                _tpConexao = TipoConexao.ConexaoRemota

                If _sOnline = "1" Then
                    _tpConexao = TipoConexao.ConexaoLocal
                End If
            Else
                _tpConexao = TipoConexao.ConexaoLocal
            End If

            'Iniciar sempre Inclusão quando for chamado diretamente do Menu
            If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" Then
                ' These shared rows are reset for an inclusion, which also steers the Finally
                ' block to LimpaForm.
                TorneRia.publica.oCliDataRow = Nothing
                TorneRia.publica.oDepDataRow = Nothing
                TorneRia.publica.oDepDepDataRow = Nothing
            End If

            _sTitle = "Identificação de Cliente"


            ' Pumps pending window messages and repaints before Conectar, which may take a while,
            ' so the form is drawn rather than blank.
            Call System.Windows.Forms.Application.DoEvents()

            Refresh()

            Conectar(_tpConexao, _sOnline)

            ' Branches on _sOnline as it stands after Conectar. The combos are loaded only for "0"
            ' and "1". For "2" they are left unloaded and the label turns red.
            Select Case _sOnline
                Case "0"
                    onlineLabel.Text = "On-Line"
                    onlineLabel.ForeColor = Color.Green
                    Call CarregaCombo()

                Case "1"
                    Text = Text & " (Local)"
                    onlineLabel.ForeColor = Color.Blue
                    Call CarregaCombo()
                Case "2"
                    onlineLabel.Text = "Off-Line"
                    onlineLabel.ForeColor = Color.Red
            End Select


            ' Each setting is read for the current store code sCodLoja through the chosen
            ' connection; the FIDELIDADE and BuscaCep entries pass "R" where the others pass "RW".
            Call Configuracao(Me, "Geral", "Identifica Saldo", sSaldo, ConfiguracaoEnum.ConfiguracaoCodLoja, String.Empty, sCodLoja, _tpConexao, "RW")
            Call Configuracao(Me, "Milhas", "IDENTIFICA", cMilhas, ConfiguracaoEnum.ConfiguracaoCodLoja, String.Empty, sCodLoja, _tpConexao, "RW")
            Call Configuracao(Me, "Ticket", "Endereco Dependente", _sEnderecoDependente, ConfiguracaoEnum.ConfiguracaoCodLoja, String.Empty, sCodLoja, _tpConexao, "RW")
            Call Configuracao(Me, "FIDELIDADE", "TIPO", _sTipoFide, ConfiguracaoEnum.Tipo, String.Empty, sCodLoja, _tpConexao, "R")
            Call Configuracao(Me, "Geral", "BuscaCep", _sCep, ConfiguracaoEnum.ConfiguracaoCodLoja, String.Empty, sCodLoja, _tpConexao, "R")

            ' An empty BuscaCep setting is treated as "N".
            If _sCep = String.Empty Then
                _sCep = "N"
            End If

            ' Fidelity is on whenever the type has any non-blank text. Example: "  " trims to
            ' empty, giving False.
            _bFidelidade = _sTipoFide.Trim <> String.Empty

            ' The comparison ignores case, so "n" and "N" both hide the four balance and debit
            ' labels; any other value shows them.
            If sSaldo.ToUpper = "N" Then
                empSldLabel.Visible = False
                empDebLabel.Visible = False
                debitoLabel.Visible = False
                saldoLabel.Visible = False

            Else
                empSldLabel.Visible = True
                empDebLabel.Visible = True
                debitoLabel.Visible = True
                saldoLabel.Visible = True
            End If

        Catch ex As Exception
            ' The exception is shown rather than rethrown, so the form still opens.
            MessageBox.Show(Me, ex.Message, "Erro FormCli005_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' New-client path when called from the menu, for inclusion, or when no client row is
            ' available. Otherwise the form is loaded from the shared rows.
            If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" OrElse TorneRia.publica.oCliDataRow Is Nothing Then
                Me.LimpaForm()
                clienteTextBox.Enabled = True
                clienteTextBox.Select()

            Else
                ' The client row is passed to StructureManager with "I" and "C" before
                ' PreencheForm fills the controls from the same row.
                oPub.StructureManager("I"c, "C"c, oCliDataRow)
                PreencheForm(oCliDataRow, "C"c)

                ' Keeps the current client code for later operations; COD_CLIENTE must be present
                ' in the row.
                sCodCliente = oCliDataRow("COD_CLIENTE")

                f7Button.Enabled = True
                f3Button.Enabled = True

                HabilitaDesabilitaCampo(True)

                ' The dependent is loaded only when a dependent row exists, so a client without
                ' one leaves sCodDependente unchanged.
                If Not oDepDataRow Is Nothing Then
                    oPub.StructureManager("I"c, "D"c, oDepDataRow)
                    PreencheForm(oDepDataRow, "D"c)
                    sCodDependente = oDepDataRow("COD_DEPENDENTE")
                End If

                DepFimFuncao(False)

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies TB_CONSUMIDOR_PRINC and then TB_CONSUMIDOR_SEC from remoteCn to localCn. The
    ''' secondary table is read only if the principal read succeeded. Rows are inserted as read,
    ''' with no check for ones already in the local table.
    ''' </summary>
    Private Sub GravarDependentes(remoteCn As Object, localCn As Object)
        Dim oSql As New ADOSeven.GenericSql
        Dim cmdTemp As New GenericCommand
        Dim dt As New DataTable
        Dim dRow As DataRow

        ' One command object serves both sides; its Connection is switched between reading and
        ' inserting.
        cmdTemp.Connection = remoteCn

        cmdTemp.CommandText = "Select * from TB_CONSUMIDOR_PRINC"

        ' If the remote read fails, nothing is written; an empty result simply skips the loop.
        If oSql.GenericReadSql(dt, cmdTemp, "Princ", Nothing, True) Then

            cmdTemp.Connection = localCn

            cmdTemp.CommandText = "Insert Into TB_CONSUMIDOR_PRINC " _
                      & "(COD_CONSUMIDOR, COD_CLIENTE, TIPO_DATA, DTA_GENERICA, COD_SETOR, COD_GRUPO, CPF, NRO_FONE, NRO_CEP, UF, MUNICIPIO, BAIRRO, COMPL_LOGR, NRO_IMOVEL, NOME_LOGRADOURO, DTA_CADASTRO )" _
                      & "Values(" _
                      & "@COD_CONSUMIDOR, " _
                      & "@COD_CLIENTE, " _
                      & "@TIPO_DATA, " _
                      & "@DTA_GENERICA, " _
                      & "@COD_SETOR, " _
                      & "@COD_GRUPO, " _
                      & "@CPF, " _
                      & "@NRO_FONE, " _
                      & "@NRO_CEP, " _
                      & "@UF, " _
                      & "@MUNICIPIO, " _
                      & "@BAIRRO, " _
                      & "@COMPL_LOGR, " _
                      & "@NRO_IMOVEL, " _
                      & "@NOME_LOGRADOURO, " _
                      & "@DTA_CADASTRO " _
                      & ")"

            ' Each pass binds one remote row to the same insert text. Parameters are cleared
            ' afterwards so the next row does not add a second set of names.
            For Each dRow In dt.Rows

                With cmdTemp.Parameters
                    .AddWithValue("@COD_CONSUMIDOR", dRow("COD_CONSUMIDOR"))
                    .AddWithValue("@COD_CLIENTE", dRow("COD_CLIENTE"))
                    .AddWithValue("@TIPO_DATA", dRow("TIPO_DATA"))
                    .AddWithValue("@DTA_GENERICA", dRow("DTA_GENERICA"))
                    .AddWithValue("@COD_SETOR", dRow("COD_SETOR"))
                    .AddWithValue("@COD_GRUPO", dRow("COD_GRUPO"))
                    .AddWithValue("@CPF", dRow("CPF"))
                    .AddWithValue("@NRO_FONE", dRow("NRO_FONE"))
                    .AddWithValue("@NRO_CEP", dRow("NRO_CEP"))
                    .AddWithValue("@UF", dRow("UF"))
                    .AddWithValue("@MUNICIPIO", dRow("MUNICIPIO"))
                    .AddWithValue("@BAIRRO", dRow("BAIRRO"))
                    .AddWithValue("@COMPL_LOGR", dRow("COMPL_LOGR"))
                    .AddWithValue("@NRO_IMOVEL", dRow("NRO_IMOVEL"))
                    .AddWithValue("@NOME_LOGRADOURO", dRow("NOME_LOGRADOURO"))
                    .AddWithValue("@DTA_CADASTRO", dRow("DTA_CADASTRO"))
                End With
                oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                cmdTemp.Parameters.Clear()
            Next


            ' Back to the remote connection for the second table's read.
            cmdTemp.Connection = remoteCn

            cmdTemp.CommandText = "Select * from TB_CONSUMIDOR_SEC"

            ' Removes the principal rows from dt so they are not replayed into TB_CONSUMIDOR_SEC.
            dt.Clear()

            If oSql.GenericReadSql(dt, cmdTemp, "SEC", Nothing, True) Then

                Dim decSaldo As Decimal = 0
                Dim decDebito As Decimal = 0

                cmdTemp.Connection = localCn

                cmdTemp.CommandText = "Insert INTO TB_CONSUMIDOR_SEC " _
                          & "(COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, " _
                                & "COD_TIPO_CONSUMIDOR, VLR_LIMITE, OBSERVACAO, " _
                                & "FLAG_BLOQUEIO, FLAG_LIMITE, COD_DEPENDENTE )" _
                          & "Values(" _
                          & "@COD_CLIENTE, " _
                          & "@COD_CONSUMIDOR, " _
                          & "@COD_CONSUMIDOR_RELAC, " _
                          & "@NOME_CONSUMIDOR, " _
                          & "@COD_TIPO_CONSUMIDOR, " _
                          & "@VLR_LIMITE, " _
                          & "@OBSERVACAO, " _
                          & "@FLAG_BLOQUEIO, " _
                          & "@FLAG_LIMITE, " _
                          & "@COD_DEPENDENTE)"

                For Each dRow In dt.Rows
                    ' Obtem o Saldo e Debito na Remota
                    decDebito = 0
                    ' Both values are reset for each row so a result from the previous dependent
                    ' cannot carry over.
                    decSaldo = 0
                    ' Works out debit and balance on the remote side from the client, consumer and
                    ' remote limit, returning them through decDebito and decSaldo.
                    GetDebitoSaldoDependente(dRow("COD_CLIENTE"), dRow("COD_CONSUMIDOR"), dRow("VLR_LIMITE"), decDebito, decSaldo, remoteCn, False)

                    With cmdTemp.Parameters
                        .AddWithValue("@COD_CLIENTE", dRow("COD_CLIENTE"))
                        .AddWithValue("@COD_CONSUMIDOR", dRow("COD_CONSUMIDOR"))
                        .AddWithValue("@COD_CONSUMIDOR_RELAC", dRow("COD_CONSUMIDOR_RELAC"))
                        .AddWithValue("@NOME_CONSUMIDOR", dRow("NOME_CONSUMIDOR"))
                        .AddWithValue("@COD_TIPO_CONSUMIDOR", dRow("COD_TIPO_CONSUMIDOR"))
                        ' The local VLR_LIMITE receives the computed balance, not the remote
                        ' limit. Example: remote limit 500 with a computed balance of 320 stores
                        ' 320.
                        .AddWithValue("@VLR_LIMITE", decSaldo)
                        .AddWithValue("@OBSERVACAO", dRow("OBSERVACAO"))
                        .AddWithValue("@FLAG_BLOQUEIO", dRow("FLAG_BLOQUEIO"))
                        .AddWithValue("@FLAG_LIMITE", dRow("FLAG_LIMITE"))
                        .AddWithValue("@COD_DEPENDENTE", dRow("COD_DEPENDENTE"))
                    End With
                    oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                    cmdTemp.Parameters.Clear()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every TB_ENDERECOS row from remoteCn to localCn with the same read-then-insert
    ''' pattern. Nothing is written when the remote read fails.
    ''' </summary>
    Private Sub GravarEnderecos(remoteCn As Object, localCn As Object)
        Dim oSql As New ADOSeven.GenericSql
        Dim cmdTemp As New GenericCommand
        Dim dt As New DataTable
        Dim dRow As DataRow = Nothing

        cmdTemp.CommandText = "Select * from TB_ENDERECOS"
        cmdTemp.Connection = remoteCn

        If oSql.GenericReadSql(dt, cmdTemp, "End", Nothing, True) Then

            cmdTemp.Connection = localCn

            cmdTemp.CommandText = "Insert Into TB_ENDERECOS " & _
                  "(COD_CLIENTE, COD_TIPO_ENDERECO, NRO_CEP, NOME_LOGRADOURO, NRO_IMOVEL, COMPL_LOGR, BAIRRO, MUNICIPIO, NRO_FONE )" &
                  "Values(" _
                  & "@COD_CLIENTE, " _
                  & "@COD_TIPO_ENDERECO, " _
                  & "@NRO_CEP, " _
                  & "@NOME_LOGRADOURO, " _
                  & "@NRO_IMOVEL, " _
                  & "@COMPL_LOGR, " _
                  & "@BAIRRO, " _
                  & "@MUNICIPIO, " _
                  & "@NRO_FONE )"

            ' Parameters are cleared after each execution because the command is reused for every
            ' row.
            For Each dRow In dt.Rows

                With cmdTemp.Parameters
                    .AddWithValue("@COD_CLIENTE", dRow("COD_CLIENTE"))
                    .AddWithValue("@COD_TIPO_ENDERECO", dRow("COD_TIPO_ENDERECO"))
                    .AddWithValue("@NRO_CEP", dRow("NRO_CEP"))
                    .AddWithValue("@NOME_LOGRADOURO", dRow("NOME_LOGRADOURO"))
                    .AddWithValue("@NRO_IMOVEL", dRow("NRO_IMOVEL"))
                    .AddWithValue("@COMPL_LOGR", dRow("COMPL_LOGR"))
                    .AddWithValue("@BAIRRO", dRow("BAIRRO"))
                    .AddWithValue("@MUNICIPIO", dRow("MUNICIPIO"))
                    .AddWithValue("@NRO_FONE", dRow("NRO_FONE"))
                End With
                oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                cmdTemp.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies TB_GRUPO (code and description) from the remote connection to the local one, row by
    ''' row.
    ''' </summary>
    Private Sub GravarGrupo(remoteCn As Object, localCn As Object)
        Dim cmdTemp As New GenericCommand
        Dim oSql As New ADOSeven.GenericSql
        Dim drTemp As DataRow
        Dim dTable As New DataTable

        cmdTemp.CommandText = "Select * from TB_GRUPO"
        cmdTemp.Connection = remoteCn

        If oSql.GenericReadSql(dTable, cmdTemp, "Grupo", Nothing, True) Then

            ' The insert runs on the local connection; the return value of each insert is not
            ' checked.
            cmdTemp.Connection = localCn
            cmdTemp.CommandText = "Insert Into TB_GRUPO (COD_GRUPO, DSC_GRUPO )" & _
                          "Values(@COD_GRUPO, @DSC_GRUPO )"
            For Each drTemp In dTable.Rows
                With cmdTemp.Parameters
                    .AddWithValue("@COD_GRUPO", drTemp("COD_GRUPO"))
                    .AddWithValue("@DSC_GRUPO", drTemp("DSC_GRUPO"))
                End With
                oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                cmdTemp.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies TB_SETOR from the remote connection to the local one, using the same pattern as
    ''' GravarGrupo.
    ''' </summary>
    Private Sub GravarSetor(remoteCn As Object, localCn As Object)
        Dim cmdTemp As New GenericCommand
        Dim oSql As New ADOSeven.GenericSql
        Dim drTemp As DataRow
        Dim dTable As New DataTable

        cmdTemp.CommandText = "Select * from TB_SETOR"
        cmdTemp.Connection = remoteCn

        If oSql.GenericReadSql(dTable, cmdTemp, "SETOR", Nothing, True) Then

            cmdTemp.Connection = localCn
            cmdTemp.CommandText = "Insert Into TB_SETOR (COD_SETOR, DSC_SETOR )" & _
                          "Values(@COD_SETOR, @DSC_SETOR )"
            For Each drTemp In dTable.Rows
                With cmdTemp.Parameters
                    .AddWithValue("@COD_SETOR", drTemp("COD_SETOR"))
                    .AddWithValue("@DSC_SETOR", drTemp("DSC_SETOR"))
                End With
                oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                cmdTemp.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Seeds TB_TIPO_CLIENTE on cn with six fixed codes, 1 to 6, each paired with its description
    ''' below; no remote data is read.
    ''' </summary>
    Private Sub GravarTiposDeCliente(cn As Object)
        Dim cmdTemp As New GenericCommand
        Dim oSql As New ADOSeven.GenericSql
        Dim iTipoCli As Integer = New Integer()
        Dim sDscTipo As String

        cmdTemp.Connection = cn

        For iTipoCli = 1 To 6

            ' Reset for each code, so a code without a matching Case would insert an empty
            ' description.
            sDscTipo = ""

            Select Case iTipoCli
                Case 1
                    sDscTipo = "Normal"
                Case 2
                    sDscTipo = "Crediário"
                Case 3
                    sDscTipo = "Conta Corrente"
                Case 4
                    sDscTipo = "Convênio"
                Case 5
                    sDscTipo = "PBM"
                Case 6
                    sDscTipo = "Convênio On-Line"
            End Select

            cmdTemp.CommandText = "Insert Into TB_TIPO_CLIENTE (COD_TIPO_CLIENTE, DSC_TIPO_CLIENTE )" & _
                          "Values(@COD_TIPO_CLIENTE, @DSC_TIPO_CLIENTE )"
            With cmdTemp.Parameters
                ' Clearing before adding is needed because the same command and parameter names
                ' are reused on each pass.
                .Clear()
                .AddWithValue("@COD_TIPO_CLIENTE", iTipoCli)
                .AddWithValue("@DSC_TIPO_CLIENTE", sDscTipo)
            End With
            oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
        Next
    End Sub

    ''' <summary>
    ''' Seeds TB_TIPO_DESCONTO on cn with codes 1 to iLimite and their fixed descriptions.
    ''' </summary>
    Private Sub GravarTiposDeDesconto(cn As Object)
        Dim cmdTemp As New GenericCommand
        Dim iCount As Integer
        Dim sDscTipo As String = New String("")
        Dim oSql As New ADOSeven.GenericSql
        Dim iLimite As Integer = 3

        cmdTemp.Connection = cn

        ' iLimite must match the Case list. sDscTipo is not reset, so a code 4 without its own
        ' Case would reuse the code 3 text.
        For iCount = 1 To iLimite
            Select Case iCount
                Case 1
                    sDscTipo = "Sobre Todos"
                Case 2
                    sDscTipo = "Sobre Ítens Menores"
                Case 3
                    sDscTipo = "Sobre Zeros"
            End Select

            cmdTemp.CommandText = "Insert Into TB_TIPO_DESCONTO (COD_TIPO_DESCONTO, DSC_TIPO_DESCONTO )" &
                              "Values(@COD_TIPO_DESCONTO, @DSC_TIPO_DESCONTO)"
            With cmdTemp.Parameters
                .Clear()
                .AddWithValue("@COD_TIPO_DESCONTO", iCount)
                .AddWithValue("@DSC_TIPO_DESCONTO", sDscTipo)
            End With
            oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)

        Next

    End Sub

    ''' <summary>
    ''' Copies TB_TIPO_ENDERECO from remoteCn to localCn, inserting each remote row once per loop
    ''' pass.
    ''' </summary>
    Private Sub GravarTiposDeEndereco(remoteCn As Object, localCn As Object)
        Dim oSql As New ADOSeven.GenericSql
        Dim cmdTemp As New GenericCommand
        Dim dt As New DataTable
        Dim dRow As DataRow = Nothing

        cmdTemp.CommandText = "Select * from TB_TIPO_ENDERECO"
        cmdTemp.Connection = remoteCn

        If oSql.GenericReadSql(dt, cmdTemp, "tpEnd", Nothing, True) Then

            cmdTemp.Connection = localCn

            cmdTemp.CommandText = "Insert Into TB_TIPO_ENDERECO (COD_TIPO_ENDERECO, DSC_TIPO_ENDERECO )" &
             "Values(@COD_TIPO_ENDERECO, @DSC_TIPO_ENDERECO )"

            For Each dRow In dt.Rows
                cmdTemp.Parameters.AddWithValue("@COD_TIPO_ENDERECO", dRow("COD_TIPO_ENDERECO"))
                cmdTemp.Parameters.AddWithValue("@DSC_TIPO_ENDERECO", dRow("DSC_TIPO_ENDERECO"))
                oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
                cmdTemp.Parameters.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Seeds TB_TIPO_OBS with codes 1 and 2 and reports whether every insert succeeded.
    ''' </summary>
    Private Function GravarTipoObservacao(cn As Object) As Boolean
        Dim cmdTemp As New GenericCommand
        Dim oSql As New ADOSeven.GenericSql
        Dim iTipo As Integer = New Integer()
        Dim sDscTipo As String = New String("")
        Dim bRet As Boolean = True

        cmdTemp.Connection = cn

        For iTipo = 1 To 2
            Select Case iTipo
                Case 1
                    sDscTipo = "Observação"
                Case 2
                    sDscTipo = "Referência"
            End Select

            cmdTemp.CommandText = "INSERT INTO TB_TIPO_OBS (COD_TIPO_OBS, DESC_TIPO_OBS )" &
                              "Values(@COD_TIPO_OBS, @DESC_TIPO_OBS)"
            With cmdTemp.Parameters
                .Clear()
                .AddWithValue("@COD_TIPO_OBS", iTipo)
                .AddWithValue("@DESC_TIPO_OBS", sDscTipo)
            End With
            ' VB's And does not short-circuit, so the second insert runs even after the first
            ' fails. Example: True then False gives False.
            bRet = bRet And oSql.GenericExecSqlNonQuery(cmdTemp, False, False, True, True)
        Next

        ' True only if both inserts reported success.
        Return bRet

    End Function

End Class
