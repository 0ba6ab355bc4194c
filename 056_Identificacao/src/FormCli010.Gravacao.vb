' Prepares the client-identification form when it is first shown, and copies customer and
' reference tables from a remote connection into a local one. The Shown handler picks online or
' offline mode from INI settings and the `_sOnline` flag, then connects and loads the combos. It
' also reads the store settings that control balances, fidelity and postal-code lookup. Its
' Finally block then either clears the form for a new lookup or fills it from the client and
' dependent rows that `_sChamada` and `oCliDataRow` describe. The Gravar routines each reuse one
' command object: they select every row through the remote connection, switch the same command to
' the local connection, and insert row by row with named parameters. The type-table routines
' instead insert fixed code/description pairs into a single connection.
Imports Auxiliares.Publicas
Imports TorneRia.publica
Imports TorneRia.Diversos
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once the form is visible. An exception during setup shows a message box titled with the
    ''' handler name, and the Finally block still runs afterwards, so the blank-or-filled decision
    ''' happens even after a failed connect or configuration read.
    ''' </summary>
    Private Sub FormCli010_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim szDebug As String = New String(String.Empty)
        Dim sEstoque As String = New String(String.Empty)

        Try
            sIniOnline = "S" 'Caso não esteja definido no Ini => ON

            sSaldo = "S" 'Caso não esteja definido no Ini => ZERO

            ' The client code box stays disabled while setup runs. Only the blank-form path in
            ' Finally turns it back on and focuses it.
            _bNovoCliente = False
            clienteTextBox.Enabled = False

            ' All four combos share the same owner-draw routine, so a change to `ComboBoxDrawItem`
            ' affects every one of them.
            AddHandler ufComboBox.DrawItem, AddressOf ComboBoxDrawItem
            AddHandler grupoComboBox.DrawItem, AddressOf ComboBoxDrawItem
            AddHandler setorComboBox.DrawItem, AddressOf ComboBoxDrawItem
            AddHandler ComboBoxFlagindIEDest.DrawItem, AddressOf ComboBoxDrawItem

            ' A debug.ini in the current directory can supply `szDebug` from Geral/Path. When it
            ' is absent or the value comes back empty, the fallback below uses the current
            ' directory.
            If System.IO.File.Exists(CurDir() & "\debug.ini") Then
                Call objINI.VarIni("Geral", "Path", szDebug, CurDir() & "\debug.ini", "R")
            End If
            ' Any existing c:\Debug.cfg is removed every time the form is shown.
            If System.IO.File.Exists("c:\Debug.cfg") = True Then
                System.IO.File.Delete("c:\Debug.cfg")
            End If


            If szDebug = String.Empty Then szDebug = CurDir()

            ' The Windows directory is looked up only when `sWinDir` is still empty. `AjeitaPath`
            ' is then applied to it with "\" in both cases.
            If sWinDir = String.Empty Then objAUX.GetWindowsDir(sWinDir, "")

            objAUX.AjeitaPath(sWinDir, "\")

            objINI.VarIni("Geral", "OnLine", sIniOnline, CurDir() & "\Clien.ini", "RW")

            ' Any INI value other than "N" starts in online mode, but `_sOnline` = "1" overrides
            ' that to offline. For example, "S" with `_sOnline` "0" gives tcONLINE, "S" with "1"
            ' gives tcOFFLINE, and "N" gives tcOFFLINE whatever `_sOnline` holds.
            If sIniOnline <> "N" Then
                _tpConexao = Auxiliares.Auxiliar.TipoConexao.tcONLINE
                If _sOnline = "1" Then
                    _tpConexao = Auxiliares.Auxiliar.TipoConexao.tcOFFLINE
                End If
            Else
                _tpConexao = Auxiliares.Auxiliar.TipoConexao.tcOFFLINE
            End If

            ' A plain identification call (empty `_sChamada` or "I") drops any client and
            ' dependent rows a caller left behind. That guarantees the Finally block takes the
            ' blank-form path.
            If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" Then

                oCliDataRow = Nothing
                oDepDataRow = Nothing
                oDepDepDataRow = Nothing

            End If

            _sTitle = "Identificação de Cliente"
            ' Pumping messages and repainting before `Conectar` lets the form draw itself before
            ' the connection attempt blocks the UI thread.
            Application.DoEvents()
            Me.Refresh()
            Conectar(_tpConexao, _sOnline)

            ' `_sOnline` is read after `Conectar`, and its value then drives the status label. "0"
            ' gives green On-Line, "1" gives blue with " (Local)" added to the title, and "2"
            ' gives red Off-Line. `CarregaCombo` runs only for "0" and "1", and any other value
            ' leaves the label untouched.
            Select Case _sOnline

                Case "0"

                    onlineLabel.Text = "On-Line"
                    onlineLabel.ForeColor = System.Drawing.Color.Green
                    CarregaCombo()

                Case "1"

                    Me.Text = Me.Text & " (Local)"
                    onlineLabel.ForeColor = System.Drawing.Color.Blue
                    CarregaCombo()

                Case "2"

                    onlineLabel.Text = "Off-Line"
                    onlineLabel.ForeColor = System.Drawing.Color.Red

            End Select

            'Mesmo offline, carrego o combo de grupo, etc. 
            CarregaComboBoxOff()

            ' These settings are read per store through the connection type chosen above. `sSaldo`
            ' holds "S" before this call, and that value is what later decides whether the balance
            ' labels show.
            Call Configuracao(Me, "Geral", "Identifica Saldo", sSaldo, ProPublicas.ConfiguracaoEnum.tpStr, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

            Call Configuracao(Me, "Milhas", "IDENTIFICA", cMilhas, ProPublicas.ConfiguracaoEnum.tpStr, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

            Call ProPublicas.Configuracao(Me, "Ticket", "Endereco Dependente", _sEnderecoDependente, ProPublicas.ConfiguracaoEnum.tpStr, String.Empty, ProPublicas.sCodLoja, _tpConexao, "RW")

            Call Configuracao(Me, "FIDELIDADE", "TIPO", _sTipoFide, ProPublicas.ConfiguracaoEnum.tpNumerico, String.Empty, ProPublicas.sCodLoja, _tpConexao, "R")

            Call Configuracao(Me, "Geral", "BuscaCep", _sCep, ProPublicas.ConfiguracaoEnum.tpStr, String.Empty, ProPublicas.sCodLoja, _tpConexao, "R")

            ' An empty postal-code lookup setting is normalized to "N", so later code never sees a
            ' blank value here.
            If _sCep = String.Empty Then

                _sCep = "N"

            End If

            ' Fidelity counts as enabled whenever the TIPO setting has any non-blank text. Only
            ' spaces, or nothing, means disabled.
            _bFidelidade = _sTipoFide.Trim() <> String.Empty

            ' The default list of state codes, each ending in ";", is placed in the variable
            ' before the notas.ini call, which receives it as its starting value in "RW" mode.
            sUFsContribIsentos = "AM;BA;CE;GO;MG;MS;MT;PA;PB;PE;RN;SE;SP;"
            Call objINI.VarInis("Gerais", "UFs Nao Aceitam Contribuinte Isento", sUFsContribIsentos, System.IO.Path.Combine(CurDir(), "notas.ini"), "RW")

            ' The comparison ignores case, so "N" or "n" hides the four balance/debit labels. Any
            ' other value, including the default "S", shows them.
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

            MessageBox.Show(Me, ex.Message, "Erro FormCli010_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' The form also starts blank when the caller asked for another mode but supplied no
            ' client row. Otherwise the client row is loaded into the structure and the form,
            ' F7/F3 and the fields are enabled, and the dependent row is loaded only if present.
            ' `DepFimFuncao(False)` runs on this path whether or not a dependent was loaded.
            If String.IsNullOrEmpty(_sChamada) OrElse _sChamada = "I" OrElse oCliDataRow Is Nothing Then

                Call LimpaForm()
                clienteTextBox.Enabled = True
                clienteTextBox.Select()

            Else

                oPub.StructureManager("I"c, "C"c, oCliDataRow)
                Call PreencheForm(oCliDataRow, "C"c)
                ' The client code is taken directly from the row's COD_CLIENTE column after the
                ' form has been filled.
                sCodCliente = oCliDataRow("COD_CLIENTE")
                f7Button.Enabled = True
                f3Button.Enabled = True
                Call HabilitaDesabilitaCampo(True)

                If oDepDataRow IsNot Nothing Then

                    oPub.StructureManager("I"c, "D"c, oDepDataRow)
                    Call PreencheForm(oDepDataRow, "D"c)
                    sCodDependente = oDepDataRow("COD_DEPENDENTE")

                End If

                Call DepFimFuncao(False)

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Copies the main consumer table and then the secondary (dependent) table from remote to
    ''' local. The secondary copy is nested inside the success check of the first read, so it is
    ''' attempted only when the main-table select succeeds.
    ''' </summary>
    Private Sub GravarDependentes(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oDT As New DataTable
        Dim oDR As DataRow

        ' One command object serves both directions. Its connection is set to remote for each
        ' select, to local for each insert batch, and back to remote before the second select.
        oGenCmdInsert.Connection = remoteCn

        oGenCmdInsert.CommandText = "Select * from TB_CONSUMIDOR_PRINC"

        If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "Princ", Nothing, True) Then

            oGenCmdInsert.Connection = localCn

            oGenCmdInsert.CommandText = "Insert Into TB_CONSUMIDOR_PRINC " _
                                      & "(COD_CONSUMIDOR, COD_CLIENTE, TIPO_DATA, DTA_GENERICA, COD_SETOR, COD_GRUPO, CPF, NRO_FONE, NRO_CEP, UF, MUNICIPIO, BAIRRO, COMPL_LOGR, NRO_IMOVEL, NOME_LOGRADOURO, DTA_CADASTRO )" _
                                      & "Values" _
                                      & "(@COD_CONSUMIDOR, @COD_CLIENTE, @TIPO_DATA, @DTA_GENERICA, @COD_SETOR, @COD_GRUPO, @CPF, @NRO_FONE, @NRO_CEP, @UF, @MUNICIPIO, @BAIRRO, @COMPL_LOGR, @NRO_IMOVEL, @NOME_LOGRADOURO, @DTA_CADASTRO )"


            ' For each remote row, its values are bound to the matching named parameters, the
            ' insert is executed, and the parameters are cleared. Without the clear, the next row
            ' would add duplicate parameter names. The execution result is not checked, so one
            ' failed row does not stop the loop.
            For Each oDR In oDT.Rows

                With oGenCmdInsert.Parameters

                    'COD_CONSUMIDOR, COD_CLIENTE, TIPO_DATA, DTA_GENERICA
                    'COD_SETOR, COD_GRUPO, CPF, NRO_FONE, NRO_CEP, UF, MUNICIPIO, 
                    'BAIRRO, COMPL_LOGR, NRO_IMOVEL, NOME_LOGRADOURO, DTA_CADASTRO

                    .AddWithValue("@COD_CONSUMIDOR", oDR("COD_CONSUMIDOR"))
                    .AddWithValue("@COD_CLIENTE", oDR("COD_CLIENTE"))
                    .AddWithValue("@TIPO_DATA", oDR("TIPO_DATA"))
                    .AddWithValue("@DTA_GENERICA", oDR("DTA_GENERICA"))
                    .AddWithValue("@COD_SETOR", oDR("COD_SETOR"))
                    .AddWithValue("@COD_GRUPO", oDR("COD_GRUPO"))
                    .AddWithValue("@CPF", oDR("CPF"))
                    .AddWithValue("@NRO_FONE", oDR("NRO_FONE"))
                    .AddWithValue("@NRO_CEP", oDR("NRO_CEP"))
                    .AddWithValue("@UF", oDR("UF"))
                    .AddWithValue("@MUNICIPIO", oDR("MUNICIPIO"))
                    .AddWithValue("@BAIRRO", oDR("BAIRRO"))
                    .AddWithValue("@COMPL_LOGR", oDR("COMPL_LOGR"))
                    .AddWithValue("@NRO_IMOVEL", oDR("NRO_IMOVEL"))
                    .AddWithValue("@NOME_LOGRADOURO", oDR("NOME_LOGRADOURO"))
                    .AddWithValue("@DTA_CADASTRO", oDR("DTA_CADASTRO"))

                End With

                oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                oGenCmdInsert.Parameters.Clear()

            Next

            oGenCmdInsert.Connection = remoteCn

            oGenCmdInsert.CommandText = "Select * from TB_CONSUMIDOR_SEC"

            ' `Clear` removes the main-table rows but keeps the same DataTable object for the
            ' secondary read.
            oDT.Clear()

            If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "SEC", Nothing, True) Then

                oGenCmdInsert.Connection = localCn

                oGenCmdInsert.CommandText = "Insert INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, OBSERVACAO, FLAG_BLOQUEIO, FLAG_LIMITE, COD_DEPENDENTE )Values(@COD_CLIENTE, @COD_CONSUMIDOR, @COD_CONSUMIDOR_RELAC, @NOME_CONSUMIDOR, @COD_TIPO_CONSUMIDOR, @VLR_LIMITE, @OBSERVACAO, @FLAG_BLOQUEIO, @FLAG_LIMITE, @COD_DEPENDENTE)"

                Dim dblDebito As Decimal
                Dim dblSaldo As Decimal


                For Each oDR In oDT.Rows

                    ' Both totals are reset for every row, so a row whose lookup does not assign
                    ' them starts from 0 rather than the previous dependent's figures.
                    dblDebito = 0
                    dblSaldo = 0
                    ' The remote row's VLR_LIMITE is passed to the debit/balance lookup, which
                    ' uses the remote connection. The resulting debit, not the remote limit, is
                    ' what gets written below.
                    GetDebitoSaldoDependente(oDR("COD_CLIENTE"), oDR("COD_CONSUMIDOR"), oDR("VLR_LIMITE"), dblSaldo, dblDebito, remoteCn, False)

                    With oGenCmdInsert.Parameters
                        .AddWithValue("@COD_CLIENTE", oDR("COD_CLIENTE"))
                        .AddWithValue("@COD_CONSUMIDOR", oDR("COD_CONSUMIDOR"))
                        .AddWithValue("@COD_CONSUMIDOR_RELAC", oDR("COD_CONSUMIDOR_RELAC"))
                        .AddWithValue("@NOME_CONSUMIDOR", oDR("NOME_CONSUMIDOR"))
                        .AddWithValue("@COD_TIPO_CONSUMIDOR", oDR("COD_TIPO_CONSUMIDOR"))
                        ' The local VLR_LIMITE column receives `dblDebito` from the lookup above.
                        ' `dblSaldo` is computed but not stored.
                        .AddWithValue("@VLR_LIMITE", dblDebito)
                        .AddWithValue("@OBSERVACAO", oDR("OBSERVACAO"))
                        .AddWithValue("@FLAG_BLOQUEIO", oDR("FLAG_BLOQUEIO"))
                        .AddWithValue("@FLAG_LIMITE", oDR("FLAG_LIMITE"))
                        .AddWithValue("@COD_DEPENDENTE", oDR("COD_DEPENDENTE"))

                    End With

                    oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                    oGenCmdInsert.Parameters.Clear()

                Next
            End If

        End If

    End Sub


    ''' <summary>
    ''' Copies every address row from remote to local with the same select-then-insert pattern,
    ''' binding nine columns per row. Insert results are not checked.
    ''' </summary>
    Private Sub GravarEnderecos(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oDT As New DataTable
        Dim oDR As DataRow = Nothing

        oGenCmdInsert.CommandText = "Select * from TB_ENDERECOS"
        oGenCmdInsert.Connection = remoteCn

        If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "End", Nothing, True) Then

            oGenCmdInsert.Connection = localCn

            oGenCmdInsert.CommandText = "Insert Into TB_ENDERECOS " _
                                      & "(COD_CLIENTE, COD_TIPO_ENDERECO, NRO_CEP, NOME_LOGRADOURO, NRO_IMOVEL, COMPL_LOGR, BAIRRO, MUNICIPIO, NRO_FONE )" _
                                      & "Values" _
                                      & "(@COD_CLIENTE, @COD_TIPO_ENDERECO, @NRO_CEP, @NOME_LOGRADOURO, @NRO_IMOVEL, @COMPL_LOGR, @BAIRRO, @MUNICIPIO, @NRO_FONE )"


            For Each oDR In oDT.Rows

                With oGenCmdInsert.Parameters

                    .AddWithValue("@COD_CLIENTE", oDR("COD_CLIENTE"))
                    .AddWithValue("@COD_TIPO_ENDERECO", oDR("COD_TIPO_ENDERECO"))
                    .AddWithValue("@NRO_CEP", oDR("NRO_CEP"))
                    .AddWithValue("@NOME_LOGRADOURO", oDR("NOME_LOGRADOURO"))
                    .AddWithValue("@NRO_IMOVEL", oDR("NRO_IMOVEL"))
                    .AddWithValue("@COMPL_LOGR", oDR("COMPL_LOGR"))
                    .AddWithValue("@BAIRRO", oDR("BAIRRO"))
                    .AddWithValue("@MUNICIPIO", oDR("MUNICIPIO"))
                    .AddWithValue("@NRO_FONE", oDR("NRO_FONE"))

                End With

                oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                oGenCmdInsert.Parameters.Clear()

            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies groups code and description. The parameter clear happens inside the With block after
    ''' execution, which has the same per-row effect as the other copy routines.
    ''' </summary>
    Private Sub GravarGrupo(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oDR As DataRow
        Dim oDT As New DataTable

        oGenCmdInsert.CommandText = "Select * from TB_GRUPO"
        oGenCmdInsert.Connection = remoteCn

        If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "Grupo", Nothing, True) Then

            oGenCmdInsert.Connection = localCn

            oGenCmdInsert.CommandText = "Insert Into TB_GRUPO (COD_GRUPO, DSC_GRUPO )Values(@COD_GRUPO, @DSC_GRUPO )"

            For Each oDR In oDT.Rows

                With oGenCmdInsert.Parameters

                    .AddWithValue("@COD_GRUPO", oDR("COD_GRUPO"))
                    .AddWithValue("@DSC_GRUPO", oDR("DSC_GRUPO"))

                    oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                    .Clear()

                End With

            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies sectors code and description, row by row, in the same way as the group copy.
    ''' </summary>
    Private Sub GravarSetor(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oDR As DataRow
        Dim oDT As New DataTable

        oGenCmdInsert.CommandText = "Select * from TB_SETOR"
        oGenCmdInsert.Connection = remoteCn

        If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "SETOR", Nothing, True) Then

            oGenCmdInsert.Connection = localCn

            oGenCmdInsert.CommandText = "Insert Into TB_SETOR (COD_SETOR, DSC_SETOR )Values(@COD_SETOR, @DSC_SETOR )"

            For Each oDR In oDT.Rows

                With oGenCmdInsert.Parameters

                    .AddWithValue("@COD_SETOR", oDR("COD_SETOR"))
                    .AddWithValue("@DSC_SETOR", oDR("DSC_SETOR"))

                    oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                    .Clear()

                End With

            Next

        End If

    End Sub

    ''' <summary>
    ''' Seeds customer types 1 to 6 into a single connection with fixed descriptions. No remote read
    ''' is involved. Parameters are cleared before each row is bound rather than after, and insert
    ''' results are not checked.
    ''' </summary>
    Private Sub GravarTiposDeCliente(ByVal cn As Object)

        Dim oGenCmd As New Conexao.GenericCommand
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim iCont As Integer

        oGenCmd.Connection = cn

        For iCont = 1 To 6

            Dim sDescri As String = ""

            Select Case iCont
                Case 1
                    sDescri = "Normal"
                Case 2
                    sDescri = "Crediário"
                Case 3
                    sDescri = "Conta Corrente"
                Case 4
                    sDescri = "Convênio"
                Case 5
                    sDescri = "PBM"
                Case 6
                    sDescri = "Convênio On-Line"
            End Select

            ' The same insert text is assigned on every pass; only the two parameter values change
            ' between iterations.
            oGenCmd.CommandText = "Insert Into TB_TIPO_CLIENTE (COD_TIPO_CLIENTE, DSC_TIPO_CLIENTE )Values(@COD_TIPO_CLIENTE, @DSC_TIPO_CLIENTE )"

            With oGenCmd.Parameters

                .Clear()

                .AddWithValue("@COD_TIPO_CLIENTE", iCont)
                .AddWithValue("@DSC_TIPO_CLIENTE", sDescri)

                oGeneric.GenericExecSqlNonQuery(oGenCmd, False, False, True, True)

            End With
        Next

    End Sub

    ''' <summary>
    ''' Seeds the three discount types, codes 1 to 3, into the given connection using the same
    ''' clear-then-bind loop as the customer types.
    ''' </summary>
    Private Sub GravarTiposDeDesconto(ByVal cn As Object)

        Dim oGenCmd As New Conexao.GenericCommand
        Dim iCont As Integer
        Dim sDescri As New String("")
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim iEnd As Integer = 3

        oGenCmd.Connection = cn

        For iCont = 1 To iEnd

            Select Case iCont

                Case 1
                    sDescri = "Sobre Todos"
                Case 2
                    sDescri = "Sobre Ítens Menores"
                Case 3
                    sDescri = "Sobre Zeros"

            End Select

            oGenCmd.CommandText = "Insert Into TB_TIPO_DESCONTO (COD_TIPO_DESCONTO, DSC_TIPO_DESCONTO )Values(@COD_TIPO_DESCONTO, @DSC_TIPO_DESCONTO)"

            With oGenCmd.Parameters

                .Clear()

                .AddWithValue("@COD_TIPO_DESCONTO", iCont)
                .AddWithValue("@DSC_TIPO_DESCONTO", sDescri)

                oGeneric.GenericExecSqlNonQuery(oGenCmd, False, False, True, True)

            End With
        Next

    End Sub

    ''' <summary>
    ''' Copies address types from remote to local with the select-then-insert pattern, clearing
    ''' parameters after each executed row.
    ''' </summary>
    Private Sub GravarTiposDeEndereco(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oDT As New DataTable
        Dim oDR As DataRow = Nothing

        oGenCmdInsert.CommandText = "Select * from TB_TIPO_ENDERECO"
        oGenCmdInsert.Connection = remoteCn

        If oGeneric.GenericReadSql(oDT, oGenCmdInsert, "tpEnd", Nothing, True) Then

            oGenCmdInsert.Connection = localCn

            oGenCmdInsert.CommandText = "Insert Into TB_TIPO_ENDERECO (COD_TIPO_ENDERECO, DSC_TIPO_ENDERECO )Values(@COD_TIPO_ENDERECO, @DSC_TIPO_ENDERECO )"

            For Each oDR In oDT.Rows

                oGenCmdInsert.Parameters.AddWithValue("@COD_TIPO_ENDERECO", oDR("COD_TIPO_ENDERECO"))
                oGenCmdInsert.Parameters.AddWithValue("@DSC_TIPO_ENDERECO", oDR("DSC_TIPO_ENDERECO"))

                oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)

                oGenCmdInsert.Parameters.Clear()

            Next

        End If

    End Sub

    ''' <summary>
    ''' Seeds observation types 1 and 2, and is the only routine here that reports success. `blnOK`
    ''' starts True and is combined with each insert's result.
    ''' </summary>
    Private Function GravarTipoObservacao(ByVal cn As Object) As Boolean

        Dim oGenCmdInsert As New Conexao.GenericCommand
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim ciRegis As Integer
        Dim sDescri As New String("")
        Dim blnOK As Boolean = True

        oGenCmdInsert.Connection = cn

        For ciRegis = 1 To 2

            Select Case ciRegis
                Case 1
                    sDescri = "Observação"
                Case 2
                    sDescri = "Referência"
            End Select

            oGenCmdInsert.CommandText = "INSERT INTO TB_TIPO_OBS (COD_TIPO_OBS, DESC_TIPO_OBS )Values(@COD_TIPO_OBS, @DESC_TIPO_OBS)"

            With oGenCmdInsert.Parameters

                .Clear()

                .AddWithValue("@COD_TIPO_OBS", ciRegis)
                .AddWithValue("@DESC_TIPO_OBS", sDescri)

                ' `And` evaluates both operands, so the second insert still runs after the first
                ' fails. For example, True then False leaves `blnOK` False, and the function
                ' returns False if any insert failed.
                blnOK = blnOK And oGeneric.GenericExecSqlNonQuery(oGenCmdInsert, False, False, True, True)
            End With
        Next
        Return blnOK
    End Function

End Class
