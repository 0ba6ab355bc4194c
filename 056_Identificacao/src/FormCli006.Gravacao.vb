' Identifies a store customer on this form and copies customer reference tables from a remote
' database into a local one. The Load handler decides between a remote and a local connection from
' the ini file and the store settings, then clears the shared client rows. CoPesquisar fills the
' shared client row, runs the block and overdue-debt checks, and decides which keys and fields the
' operator can use next. The encomenda routine reads that same row to narrow its open-order
' listing to one client. The Gravar routines each read one remote table and insert its rows one at
' a time through the local connection.
Imports TorneRia
Imports Almevik
Imports System.IO
Imports TorneRia.publica
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports TorneRia.Publicas
Imports TorneRia.Diversos
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas

Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each argument is ByRef, so the caller reads the outcome back: encontrouBoolean is the search
    ''' result, bfaz reports whether the client passed the checks, and pesquisar becomes True once
    ''' the form is ready for the next step. The i argument is passed straight to PesquisaCliente.
    ''' If nothing is found, bfaz and pesquisar keep whatever values the caller passed in.
    ''' </summary>
    Public Sub CoPesquisar(ByRef encontrouBoolean As Boolean, ByRef pesquisastring As String, ByRef i As Integer, ByRef bfaz As Boolean, ByRef pesquisar As Boolean)

        ' This flag lets the Finally block skip refilling the form after an exception has already
        ' been shown to the user.
        Dim _bError As Boolean = False

        Try
            ' PesquisaCliente loads the match into the shared oCliDataRow, which the rest of this
            ' method and encomenda depend on.
            encontrouBoolean = PesquisaCliente(Me, pesquisastring, TorneRia.publica.oCliDataRow, Conexao.GenericCommand.GenericConnection, codClienteString, i, "", False)

            If encontrouBoolean Then
                oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)
                PreencheForm(oCliDataRow, "C")
                sCodCliente = oCliDataRow("COD_CLIENTE")

                ' Clients start out as allowed. The block authorisation and the due-date check
                ' below can each turn this back to False, and a False value ends in
                ' cancelaOperacao.
                bfaz = True

                ' Conveniado clients skip the block and debt checks entirely. Only F8 is enabled,
                ' and focus moves to F12.
                If oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.ConveniadoCliente Then	'descarta a consulta de saldo via service

                    pesquisar = True

                    f8Button.Enabled = True
                    f12Button.Focus()

                Else
                    'o SubPrincipal esta permitindo que um bloqueado totalmente passe para ca para atualizar seus dados cadastrais.
                    If oCliDataRow("STATUS_CLIENTE") = "B" Then
                        ' A fully blocked client is only let through if AutorizarClienteBloqueado
                        ' returns True for this user and billing date.
                        bfaz = AutorizarClienteBloqueado(sUser, drEmpresa("DTA_FATURAMENTO"), False)
                    End If

                    If bfaz Then
                        'esta tratando apenas de dependentes principais
                        If CDbl(oDadosCli.cliDebito) > 0 Then
                            ' The due-date check runs only when the client has a positive debt. A
                            ' missing due date becomes Nothing and a missing grace period becomes
                            ' 0 before being passed on.
                            bfaz = VerVencimento(sCodCliente, GetValueDBNull(oCliDataRow("DTA_VENCIMENTO"), Nothing), GetValueDBNull(oCliDataRow("DIAS_CARENCIA"), 0), drEmpresa("DTA_FATURAMENTO"), True, sUser, sCodLoja, Nothing)
                        End If
                    End If

                    If bfaz Then

                        F6Button.Enabled = True
                        f8Button.Enabled = True
                        clienteTextBox.Enabled = False
                        ' Editing is turned off here first. The branch below turns it back on only
                        ' for client types that have no dependents.
                        Me.HabilitaDesabilitaCampo(False)

                        ' These three types identify through a dependent, so F12 is held back and
                        ' the operator is sent to the dependent field. Every other type can go
                        ' straight on with F7 and F12.
                        If oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.ConveniadoFuncionarios _
                        Or oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.ConveniadoDependentes _
                        Or oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.ConsumidorSecundario Then

                            f12Button.Enabled = False
                            dependTextBox.Enabled = True
                            dependTextBox.Focus()

                        Else

                            f7Button.Enabled = True
                            Me.HabilitaDesabilitaCampo(True)
                            dependTextBox.Enabled = False
                            f12Button.Focus()

                        End If

                        pesquisar = True
                    Else
                        ' Reached when the client was refused by the block authorisation or by the
                        ' due-date check.
                        cancelaOperacao(False)
                    End If
                End If


            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro CoPesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error)

            _bError = True

        Finally

            ' This runs after every branch, including the not-found path, as long as no exception
            ' was raised and a row object is held. In the found path, the form is filled a second
            ' time.
            If Not _bError Then
                If Not oCliDataRow Is Nothing Then
                    PreencheForm(oCliDataRow, "C")
                End If
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Lists the store's open orders ("A" status) that still have units left to deliver. The list
    ''' covers one client when oCliDataRow is set and every client otherwise. It is shown in a
    ''' browse window only if at least one row qualifies.
    ''' </summary>
    Private Sub encomenda()

        Dim dtEnc As New DataTable
        Dim dtBrowse As New DataTable
        Dim sTextCod As String
        Dim sTextDsc As String
        Dim iPendente As Integer = 0
        Dim browser As New browseForm


        Try

            ' The boolean picks the query variant with a client filter. The @CODCLIENTE parameter
            ' below is added under the same condition.
            _oComando.CommandText = ComandoTxt.Encomendas(Not oCliDataRow Is Nothing)

            With _oComando.Parameters

                .Clear()

                .AddWithValue("@CODLOJA", sCodLoja)
                .AddWithValue("@STSENCOMENDA", "A")

                If Not oCliDataRow Is Nothing Then
                    .AddWithValue("@CODCLIENTE", oCliDataRow("COD_CLIENTE"))
                End If

            End With

            If _oADO.GenericReadSql(dtEnc, _oComando, "ENCOMENDA", Nothing, True) Then

                If dtEnc.Rows.Count > 0 Then

                    For i As Integer = 0 To dtEnc.Rows.Count - 1

                        sTextCod = String.Empty
                        sTextDsc = String.Empty
                        iPendente = 0

                        sTextDsc = dtEnc.Rows(i)("DSC_PRODUTO").ToString
                        ' The stock quantity is stored in sTextCod and ends up in the qt_est
                        ' column.
                        sTextCod = dtEnc.Rows(i)("QTA_ESTOQUE")

                        Try

                            ' Pending equals ordered minus delivered, for example 5 ordered and 2
                            ' delivered gives 3. An order with 4 ordered and 4 delivered gives 0
                            ' and is skipped. If either value cannot be converted, such as a null,
                            ' pending becomes 0 and the row is skipped.
                            iPendente = Convert.ToInt32(dtEnc.Rows(i)("QTD_ENCOMENDA"))
                            iPendente -= Convert.ToInt32(dtEnc.Rows(i)("QTD_ENTREGA"))

                        Catch ex As Exception
                            iPendente = 0
                        End Try

                        If iPendente > 0 Then

                            ' Columns are created the first time a pending row appears, so the
                            ' table stays empty when nothing is pending. Their order must match
                            ' the 18 values passed to Rows.Add below.
                            If dtBrowse.Columns.Count = 0 Then
                                dtBrowse.Columns.Add("cd_prd")
                                dtBrowse.Columns.Add("cd_cli")
                                dtBrowse.Columns.Add("qt_enc")
                                dtBrowse.Columns.Add("dt_enc")
                                dtBrowse.Columns.Add("st_reg")
                                dtBrowse.Columns.Add("nr_ped")
                                dtBrowse.Columns.Add("qt_aten")
                                dtBrowse.Columns.Add("ds_obs")
                                dtBrowse.Columns.Add("qt_entr")
                                dtBrowse.Columns.Add("cd_user")
                                dtBrowse.Columns.Add("nr_vda")
                                dtBrowse.Columns.Add("vl_vda")
                                dtBrowse.Columns.Add("dt_prev")
                                dtBrowse.Columns.Add("dt_emis")
                                dtBrowse.Columns.Add("dt_entr")
                                dtBrowse.Columns.Add("ds_prd")
                                dtBrowse.Columns.Add("qt_est")
                                dtBrowse.Columns.Add("qt_pen")
                            End If

                            ' CDate on the order date throws if the value cannot be converted. The
                            ' outer handler then reports the error, and no browse window is
                            ' opened.
                            dtBrowse.Rows.Add(dtEnc.Rows(i)("COD_PRODUTO"), _
                                              dtEnc.Rows(i)("COD_CLIENTE"), _
                                              dtEnc.Rows(i)("QTD_ENCOMENDA"), _
                                              _oData.DToC(CDate(dtEnc.Rows(i)("DTA_ENCOMENDA"))), _
                                              dtEnc.Rows(i)("STS_ENCOMENDA"), _
                                              dtEnc.Rows(i)("NRO_PEDIDO"), _
                                              dtEnc.Rows(i)("QTD_ATENDIDO"), _
                                              dtEnc.Rows(i)("DSC_OBSERVACAO"), _
                                              dtEnc.Rows(i)("QTD_ENTREGA"), _
                                              dtEnc.Rows(i)("COD_USUARIO"), _
                                              dtEnc.Rows(i)("NRO_VENDA"), _
                                              dtEnc.Rows(i)("VLR_VENDA"), _
                                              dtEnc.Rows(i)("DTA_PREVISTO"), _
                                              dtEnc.Rows(i)("DTA_EMISSAO"), _
                                              dtEnc.Rows(i)("DTA_ENTREGA"), _
                                              sTextDsc, _
                                              sTextCod, _
                                              iPendente.ToString)

                        End If

                    Next

                    If dtBrowse.Rows.Count > 0 Then
                        browser.BrowseTable(Nothing, dtBrowse, "Encomenda", "A")
                    End If

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Encomenda", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Runs once when the form opens. It decides the connection type, loads the store settings,
    ''' connects, and adjusts the labels for the connection state and the balance setting.
    ''' </summary>
    Private Sub FormCli005_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sTextAux As New String("")
        Dim sTextPth As New String("")

        Try

            ' Both values default to "S" before being handed by reference to the calls below,
            ' which read or write them in "RW" mode.
            Me.sIniOnline = "S"
            Me.sSaldo = "S"

            If File.Exists(CurDir() & "\" & "debug.ini") Then
                objINI.VarIni("Geral", "Path", sTextPth, CurDir() & "\" & "debug.ini", "R")
            End If

            ' Any existing c:\Debug.cfg file is deleted each time the form loads.
            If File.Exists("c:\Debug.cfg") Then
                File.Delete("c:\Debug.cfg")
            End If

            If sTextPth = String.Empty Then
                sTextPth = CurDir()
            End If

            objINI.VarIni("Geral", "OnLine", sIniOnline, sWinDir & "Clien.ini", "RW")
            ' Only an explicit "N" in Clien.ini selects the local connection. Any other value,
            ' including the "S" default, selects remote.
            If Me.sIniOnline <> "N" Then
                _tpConexao = TipoConexao.Remoto
            Else
                _tpConexao = TipoConexao.Local
            End If

            ProPublicas.Configuracao(Me, "Geral", "Identifica Saldo", Me.sSaldo, ProPublicas.ConfiguracaoEnum.Loja, String.Empty, sCodLoja, Me._tpConexao, "RW")
            ProPublicas.Configuracao(Me, "Milhas", "IDENTIFICA", Me.cMilhas, ProPublicas.ConfiguracaoEnum.Loja, String.Empty, sCodLoja, Me._tpConexao, "RW")

            ' Clearing the shared rows stops a client or dependent from an earlier identification
            ' from carrying over into this one.
            TorneRia.publica.oCliDataRow = Nothing
            TorneRia.publica.oDepDataRow = Nothing
            TorneRia.publica.oDepDepDataRow = Nothing

            Me._sTitle = "Identificação de Cliente"

            Me.Conectar(_tpConexao = TipoConexao.Remoto, _sOnline)
            ' Conectar reports the result as "0" for online, "1" for local, or "2" for off-line.
            ' Only the online case loads the combo, and the local case only adds a suffix to the
            ' title.
            Select Case _sOnline

                Case "0" 'online
                    Me.onlineLabel.Text = "On-Line"
                    Me.onlineLabel.ForeColor = Color.Green
                    Me.CarregaCombo()

                Case "1" 'Local
                    Me.Text &= " (Local)"

                Case "2" 'off-line

                    Me.onlineLabel.Text = "Off-Line"
                    Me.onlineLabel.ForeColor = Color.Red

            End Select

            ' The check is case-insensitive, so a setting of "n" also hides the four balance and
            ' debt labels.
            If Me.sSaldo.ToUpper = "N" Then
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

            MessageBox.Show(Me, ex.Message, "Erro FormCli005_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' This runs even after an error, so the form always opens cleared with the cursor in
            ' the client field.
            LimpaForm()

            clienteTextBox.Select()

        End Try

    End Sub

    ''' <summary>
    ''' Copies TB_CONSUMIDOR_PRINC and then TB_CONSUMIDOR_SEC from the remote connection into the
    ''' local one. Secondary rows are written with a freshly computed balance instead of the stored
    ''' limit. The secondary copy only runs if the principal table was read successfully.
    ''' </summary>
    Private Sub GravarDependentes(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim _oADO As New Conexao.ADOSeven.GenericSql
        Dim _oComando As New Conexao.GenericCommand
        Dim _oDR As DataRow
        Dim _oData As New DataTable

        _oComando.Connection = remoteCn
        _oComando.CommandText = "Select * from TB_CONSUMIDOR_PRINC"

        If _oADO.GenericReadSql(_oData, _oComando, "Princ", Nothing, True) Then

            _oComando.Connection = localCn
            _oComando.CommandText = "Insert Into TB_CONSUMIDOR_PRINC (COD_CONSUMIDOR, COD_CLIENTE, TIPO_DATA, DTA_GENERICA, COD_SETOR, COD_GRUPO, CPF, NRO_FONE, NRO_CEP, UF, MUNICIPIO, BAIRRO, COMPL_LOGR, NRO_IMOVEL, NOME_LOGRADOURO, DTA_CADASTRO )" & _
                                    "Values(@COD_CONSUMIDOR, @COD_CLIENTE, @TIPO_DATA, @DTA_GENERICA, @COD_SETOR, @COD_GRUPO, @CPF, @NRO_FONE, @NRO_CEP, @UF, @MUNICIPIO, @BAIRRO, @COMPL_LOGR, @NRO_IMOVEL, @NOME_LOGRADOURO, @DTA_CADASTRO )"
            ' One insert command is reused for every row. Parameters are added in the same order
            ' as the VALUES list and cleared after each execution so the next row binds its own
            ' values.
            For Each _oDR In _oData.Rows

                With _oComando.Parameters

                    .AddWithValue("@COD_CONSUMIDOR", _oDR("COD_CONSUMIDOR"))

                    .AddWithValue("@COD_CLIENTE", _oDR("COD_CLIENTE"))

                    .AddWithValue("@TIPO_DATA", _oDR("TIPO_DATA"))

                    .AddWithValue("@DTA_GENERICA", _oDR("DTA_GENERICA"))

                    .AddWithValue("@COD_SETOR", _oDR("COD_SETOR"))

                    .AddWithValue("@COD_GRUPO", _oDR("COD_GRUPO"))

                    .AddWithValue("@CPF", _oDR("CPF"))

                    .AddWithValue("@NRO_FONE", _oDR("NRO_FONE"))

                    .AddWithValue("@NRO_CEP", _oDR("NRO_CEP"))

                    .AddWithValue("@UF", _oDR("UF"))

                    .AddWithValue("@MUNICIPIO", _oDR("MUNICIPIO"))

                    .AddWithValue("@BAIRRO", _oDR("BAIRRO"))

                    .AddWithValue("@COMPL_LOGR", _oDR("COMPL_LOGR"))

                    .AddWithValue("@NRO_IMOVEL", _oDR("NRO_IMOVEL"))

                    .AddWithValue("@NOME_LOGRADOURO", _oDR("NOME_LOGRADOURO"))

                    .AddWithValue("@DTA_CADASTRO", _oDR("DTA_CADASTRO"))

                End With

                _oADO.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                _oComando.Parameters.Clear()

            Next

            _oComando.Connection = remoteCn
            _oComando.CommandText = "Select * from TB_CONSUMIDOR_SEC"
            ' Clear empties the rows from the principal read before the same DataTable is filled
            ' with secondary rows.
            _oData.Clear()

            If _oADO.GenericReadSql(_oData, _oComando, "SEC", Nothing, True) Then

                Dim _iDebCli As Decimal
                Dim _iSldDep As Decimal

                _oComando.Connection = localCn
                _oComando.CommandText = "Insert INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, OBSERVACAO, FLAG_BLOQUEIO, FLAG_LIMITE, COD_DEPENDENTE )" & _
                                        "Values(@COD_CLIENTE, @COD_CONSUMIDOR, @COD_CONSUMIDOR_RELAC, @NOME_CONSUMIDOR, @COD_TIPO_CONSUMIDOR, @VLR_LIMITE, @OBSERVACAO, @FLAG_BLOQUEIO, @FLAG_LIMITE, @COD_DEPENDENTE)"

                For Each _oDR In _oData.Rows

                    ' Both outputs are reset for each row, so values from the previous dependent
                    ' cannot carry over if the call leaves them unchanged.
                    _iDebCli = 0
                    _iSldDep = 0

                    ' The balance is worked out against the remote connection from the client, the
                    ' consumer and the stored limit. Only the resulting balance is written to the
                    ' local table below.
                    GetDebitoSaldoDependente(_oDR("COD_CLIENTE"), _oDR("COD_CONSUMIDOR"), _oDR("VLR_LIMITE"), _iDebCli, _iSldDep, remoteCn, False)

                    With _oComando.Parameters

                        .AddWithValue("@COD_CLIENTE", _oDR("COD_CLIENTE"))

                        .AddWithValue("@COD_CONSUMIDOR", _oDR("COD_CONSUMIDOR"))

                        .AddWithValue("@COD_CONSUMIDOR_RELAC", _oDR("COD_CONSUMIDOR_RELAC"))

                        .AddWithValue("@NOME_CONSUMIDOR", _oDR("NOME_CONSUMIDOR"))

                        .AddWithValue("@COD_TIPO_CONSUMIDOR", _oDR("COD_TIPO_CONSUMIDOR"))

                        ' The local VLR_LIMITE column receives the computed remaining balance, not
                        ' the limit read from the remote table.
                        .AddWithValue("@VLR_LIMITE", _iSldDep)

                        .AddWithValue("@OBSERVACAO", _oDR("OBSERVACAO"))

                        .AddWithValue("@FLAG_BLOQUEIO", _oDR("FLAG_BLOQUEIO"))

                        .AddWithValue("@FLAG_LIMITE", _oDR("FLAG_LIMITE"))

                        .AddWithValue("@COD_DEPENDENTE", _oDR("COD_DEPENDENTE"))

                    End With

                    _oADO.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                    _oComando.Parameters.Clear()

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies every TB_ENDERECOS row from the remote connection into the local one. If the remote
    ''' read fails, nothing is inserted.
    ''' </summary>
    Private Sub GravarEnderecos(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim _oADO As New Conexao.ADOSeven.GenericSql
        Dim _oComando As New Conexao.GenericCommand
        Dim _oData As New DataTable
        Dim _oDR As DataRow = Nothing

        _oComando.CommandText = "Select * from TB_ENDERECOS"
        _oComando.Connection = remoteCn

        If _oADO.GenericReadSql(_oData, _oComando, "End", Nothing, True) Then


            _oComando.Connection = localCn
            _oComando.CommandText = "Insert Into TB_ENDERECOS (COD_CLIENTE, COD_TIPO_ENDERECO, NRO_CEP, NOME_LOGRADOURO, NRO_IMOVEL, COMPL_LOGR, BAIRRO, MUNICIPIO, NRO_FONE )" & _
                                    "Values(@COD_CLIENTE, @COD_TIPO_ENDERECO, @NRO_CEP, @NOME_LOGRADOURO, @NRO_IMOVEL, @COMPL_LOGR, @BAIRRO, @MUNICIPIO, @NRO_FONE )"

            ' Each address is inserted separately. The parameters are cleared after every
            ' execution so the nine values are bound again for the next row.
            For Each _oDR In _oData.Rows

                With _oComando.Parameters

                    .AddWithValue("@COD_CLIENTE", _oDR("COD_CLIENTE"))

                    .AddWithValue("@COD_TIPO_ENDERECO", _oDR("COD_TIPO_ENDERECO"))

                    .AddWithValue("@NRO_CEP", _oDR("NRO_CEP"))

                    .AddWithValue("@NOME_LOGRADOURO", _oDR("NOME_LOGRADOURO"))

                    .AddWithValue("@NRO_IMOVEL", _oDR("NRO_IMOVEL"))

                    .AddWithValue("@COMPL_LOGR", _oDR("COMPL_LOGR"))

                    .AddWithValue("@BAIRRO", _oDR("BAIRRO"))

                    .AddWithValue("@MUNICIPIO", _oDR("MUNICIPIO"))

                    .AddWithValue("@NRO_FONE", _oDR("NRO_FONE"))

                End With

                _oADO.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                _oComando.Parameters.Clear()

            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies every TB_GRUPO row, both code and description, from the remote connection into the
    ''' local table. A failed read leaves the local table untouched.
    ''' </summary>
    Private Sub GravarGrupo(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim _oComando As New Conexao.GenericCommand
        Dim _oADO As New Conexao.ADOSeven.GenericSql
        Dim _oData As New DataTable
        Dim _oDR As DataRow


        _oComando.CommandText = "Select * from TB_GRUPO"
        _oComando.Connection = remoteCn

        If _oADO.GenericReadSql(_oData, _oComando, "Grupo", Nothing, True) Then

            _oComando.Connection = localCn
            _oComando.CommandText = "Insert Into TB_GRUPO (COD_GRUPO, DSC_GRUPO )" & _
                                    "Values(@COD_GRUPO, @DSC_GRUPO )"

            For Each _oDR In _oData.Rows

                With _oComando.Parameters

                    .AddWithValue("@COD_GRUPO", _oDR("COD_GRUPO"))

                    .AddWithValue("@DSC_GRUPO", _oDR("DSC_GRUPO"))

                End With

                _oADO.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                ' Clearing here stops the next row's AddWithValue calls from stacking a second
                ' @COD_GRUPO and @DSC_GRUPO onto the command.
                _oComando.Parameters.Clear()

            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies every TB_SETOR row, both code and description, from the remote connection into the
    ''' local table. It follows the same read-then-insert steps as GravarGrupo.
    ''' </summary>
    Private Sub GravarSetor(ByVal remoteCn As Object, ByVal localCn As Object)

        Dim _oComando As New Conexao.GenericCommand
        Dim _oADO As New Conexao.ADOSeven.GenericSql
        Dim _oData As New DataTable
        Dim _oDR As DataRow


        _oComando.CommandText = "Select * from TB_SETOR"
        _oComando.Connection = remoteCn

        If _oADO.GenericReadSql(_oData, _oComando, "SETOR", Nothing, True) Then

            _oComando.Connection = localCn
            _oComando.CommandText = "Insert Into TB_SETOR (COD_SETOR, DSC_SETOR )" & _
                                    "Values(@COD_SETOR, @DSC_SETOR )"

            For Each _oDR In _oData.Rows

                With _oComando.Parameters

                    .AddWithValue("@COD_SETOR", _oDR("COD_SETOR"))

                    .AddWithValue("@DSC_SETOR", _oDR("DSC_SETOR"))

                End With

                _oADO.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                ' The parameter list is emptied after each insert so the next sector row starts
                ' with only its own two values.
                _oComando.Parameters.Clear()

            Next

        End If

    End Sub

End Class
