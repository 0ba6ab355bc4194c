' Part of the client identification form: it looks up a customer, fills or clears the screen,
' switches which fields can be edited, detects edits against the loaded record, and copies the
' state table between connections. Pesquisar drives the flow. It loads the customer into
' publica.oCliDataRow, runs the block, credit-limit and due-date checks, and then enables buttons
' and fields through HabilitaDesabilitaCampo. LimpaForm resets the state these members share:
' publica.sCodCliente and the dependent codes, _bLimite and the combo selections. NeedUpdate later
' compares the on-screen values with publica.oCliDataRow, and it relies on _bNovoCliente, which
' Pesquisar sets after a new registration.
Imports TorneRia
Imports TorneRia.Publicas
Imports TorneRia.Diversos
Imports Conexao.GenericCommand
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao.Permissao
Imports Forms_Cli
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.clsEnumeradores
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares.clsEnum

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every TB_UF row read through remoteCn into TB_UF on localCn, one parameterised insert
    ''' per row, reusing a single command object for both the read and the writes.
    ''' </summary>
    Private Sub GravarUf(remoteCn, localCn)

        Dim myCmd_Remoto As New Conexao.GenericCommand
        Dim mySql_Remoto As New Conexao.ADOSeven.GenericSql
        Dim DtRemoto As New DataTable
        Dim dr As DataRow

        ' The select returns all columns, but only UF and DSC_UF are used below, so the local
        ' table must accept those two columns.
        myCmd_Remoto.CommandText = "Select * from TB_UF"
        myCmd_Remoto.Connection = remoteCn

        ' The copy only runs when GenericReadSql reports success; otherwise nothing is inserted
        ' and the method returns silently.
        If mySql_Remoto.GenericReadSql(DtRemoto, myCmd_Remoto, "UF") Then
            ' The read is finished at this point, so the same command is pointed at the local
            ' connection and turned into the insert.
            myCmd_Remoto.Connection = localCn
            myCmd_Remoto.CommandText = "Insert Into TB_UF (UF, DSC_UF )Values(@UF, @DSC_UF )"
            For Each dr In DtRemoto.Rows
                With myCmd_Remoto.Parameters
                    .AddWithValue("@UF", dr("UF"))
                    .AddWithValue("@DSC_UF", dr("DSC_UF"))
                    mySql_Remoto.GenericExecSqlNonQuery(myCmd_Remoto)
                    ' The parameters must be cleared after each execution; otherwise the next row
                    ' would add @UF and @DSC_UF a second time to the same collection.
                    .Clear()
                End With
            Next
        End If

    End Sub


    ''' <summary>
    ''' Turns the editable customer fields on or off together. clienteTextBox and dependTextBox are
    ''' left out because Pesquisar sets them on their own, after calling this.
    ''' </summary>
    Private Sub HabilitaDesabilitaCampo(ByVal paramBoolean As Boolean)
        Try
            CartaoTextBox.Enabled = paramBoolean
            nr_cfcpfTextBox.Enabled = paramBoolean
            nr_cepTextBox.Enabled = paramBoolean
            ds_endTextBox.Enabled = paramBoolean
            ds_complTextBox.Enabled = paramBoolean
            ds_bairTextBox.Enabled = paramBoolean
            ds_municTextBox.Enabled = paramBoolean
            nr_foneTextBox.Enabled = paramBoolean
            nr_doc2TextBox.Enabled = paramBoolean
            nr_docTextBox.Enabled = paramBoolean
            ufComboBox.Enabled = paramBoolean
            tpDocComboBox.Enabled = paramBoolean
            contatoTextBox.Enabled = paramBoolean
            dt_nscMaskedTextBox.Enabled = paramBoolean
            nr_celTextBox.Enabled = paramBoolean
            nr_faxTextBox.Enabled = paramBoolean
            nr_DDDTextBox.Enabled = paramBoolean
            nro_imovelTextBox.Enabled = paramBoolean
            tpContComboBox.Enabled = paramBoolean
            MilhagemCheckBox.Enabled = paramBoolean
            SexoComboBox.Enabled = paramBoolean
            setorComboBox.Enabled = paramBoolean
            grupoComboBox.Enabled = paramBoolean
            ComboBoxFlagindIEDest.Enabled = paramBoolean
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the caller decides how to show
            ' them; LimpaForm and NeedUpdate show their errors themselves instead.
            Throw New Exception("Erro HabilitaDesabilitaCampo" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the screen and the shared customer state to "no customer loaded". Text boxes become
    ''' empty, money labels become "0,00" in comma-decimal format, and combos return to their first
    ''' entry.
    ''' </summary>
    Private Sub LimpaForm()
        Try
            AlterarCor(System.Drawing.Color.White)
            clienteTextBox.Text = String.Empty
            nr_cfcpfTextBox.Text = String.Empty
            nr_cepTextBox.Text = String.Empty
            ds_endTextBox.Text = String.Empty
            ds_complTextBox.Text = String.Empty
            ds_bairTextBox.Text = String.Empty
            nr_faxTextBox.Text = String.Empty
            nr_celTextBox.Text = String.Empty
            ds_municTextBox.Text = String.Empty
            dt_vencLabel.Text = String.Empty
            pc_acrescLabel.Text = String.Empty
            pc_pgtdpLabel.Text = String.Empty
            nr_foneTextBox.Text = String.Empty
            dt_incLabel.Text = String.Empty
            nr_doc2TextBox.Text = String.Empty
            nr_docTextBox.Text = String.Empty
            tipo_cliLabel.Text = String.Empty
            nr_tabLabel.Text = String.Empty
            ds_prmLabel.Text = String.Empty
            dependTextBox.Text = String.Empty
            funDebLabel.Text = String.Empty
            funSldLabel.Text = String.Empty
            nro_imovelTextBox.Text = String.Empty
            nr_DDDTextBox.Text = String.Empty
            contatoTextBox.Text = String.Empty
            ' Numeric labels get a zero text rather than an empty one, so they always show a value
            ' even when no customer is loaded.
            nr_carencLabel.Text = "0"
            empLimLabel.Text = "0,00"
            empDebLabel.Text = "0,00"
            empSldLabel.Text = "0,00"

            pc_dscLabel.Text = "0,00"
            pc_acrescLabel.Text = "0,00"
            pc_pgtdpLabel.Text = "0,00"

            id_dscLabel.Text = "N"
            ' Index 0 is the default entry for these combos, while SexoComboBox below gets -1,
            ' which leaves no item selected.
            setComboDefault(ufComboBox, 0)
            setComboDefault(grupoComboBox, 0)
            setComboDefault(setorComboBox, 0)
            setComboDefault(tpDocComboBox, 0)
            setComboDefault(tpContComboBox, 0)
            setComboDefault(tpContComboBox, 0)
            SexoComboBox.SelectedIndex = -1
            MilhagemCheckBox.Checked = False

            ' Clearing the customer, dependent and dependent-of-dependent codes makes the next
            ' search start with nothing selected; _bLimite is also reset so an earlier over-limit
            ' state does not carry over.
            publica.sCodCliente = String.Empty
            publica.sCodDependente = String.Empty
            publica.sCodDepDep = String.Empty
            dt_nscMaskedTextBox.Clear()
            _bLimite = False
            CartaoTextBox.Text = String.Empty
            ' The IE-destination combo is given the value -99 through SetSelectedValue rather than
            ' an index.
            SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, -99)


        Catch ex As Exception
            ' Failures are shown in a message box and not rethrown, so a caller of LimpaForm
            ' carries on even if the reset was partial.
            MessageBox.Show(Me, ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when any on-screen field differs from the loaded customer row. It returns False
    ''' when no row is loaded, when the dependent-address case is skipped, or when an error occurs.
    ''' </summary>
    Private Function NeedUpdate() As Boolean
        Dim flagindIE As String

        Try

            ' The function name doubles as the result variable, so every path that leaves the If
            ' blocks without assigning it returns False.
            NeedUpdate = False
            If Not publica.oCliDataRow Is Nothing Then
                'SO VERIFICA SE O CLIENTE FOR NOVO E NAO FOR DEPENDENTE DO DEPENDENTE.. DESTA MANEIRA, ELE SO ALTERA O DEPENTENTE PRINCIPAL COM O ENDERECO DO DEPENDENTE DO DEPENDENTE (CASO HAJA)
                If (_bNovoCliente OrElse _sEnderecoDependente <> "S") OrElse publica.oDepDataRow Is Nothing Then

                    ' Masks are removed before comparing, so "123.456.789-09" becomes
                    ' "12345678909" and matches a CNPJ_CPF stored without punctuation; the CEP
                    ' loses "-" and "." the same way.
                    Dim sCnpjCpf As String = nr_cfcpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", "")
                    Dim sNrcep As String = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")
                    ' Only the piece at position 1 of the combo text, split on " - ", is compared
                    ' with flag_indiedest; a blank combo becomes "", which also matches a DBNull
                    ' column.
                    flagindIE = If(ComboBoxFlagindIEDest.Text.Trim = "", "", objSTR.RetString(ComboBoxFlagindIEDest.Text, " - ", 1).Trim)

                    ' Each pair is trimmed on both sides, so differences in spaces alone never
                    ' trigger an update. Combos are compared through oPub.GetValuecbo against the
                    ' DSC_ description columns, not against codes, and sex and mileage go through
                    ' VerSexo and VerMilha.
                    With publica.oCliDataRow
                        'se o cliente esta sendo alterado
                        If Trim(sCnpjCpf) <> Trim(.Item("CNPJ_CPF").ToString) OrElse
                            Trim(nr_foneTextBox.Text) <> Trim(.Item("NRO_FONE").ToString) OrElse
                            Trim(nr_DDDTextBox.Text) <> Trim(.Item("NRO_DDD").ToString) OrElse
                            Trim(nr_celTextBox.Text) <> Trim(.Item("NRO_CELULAR").ToString) OrElse
                                Trim(nr_faxTextBox.Text) <> Trim(.Item("NRO_FAX").ToString) OrElse
                                Trim(sNrcep) <> Trim(.Item("NRO_CEP").ToString) OrElse
                            Trim(ds_endTextBox.Text) <> Trim(.Item("NOME_LOGRADOURO").ToString) OrElse
                            Trim(nro_imovelTextBox.Text) <> Trim(.Item("NRO_IMOVEL").ToString) OrElse
                            Trim(ds_complTextBox.Text) <> Trim(.Item("COMPLEMENTO").ToString) OrElse
                            Trim(ds_bairTextBox.Text) <> Trim(.Item("BAIRRO").ToString) OrElse
                            Trim(ds_municTextBox.Text) <> Trim(.Item("MUNICIPIO").ToString) OrElse
                            Trim(oPub.GetValuecbo(ufComboBox.SelectedItem, "")) <> Trim(.Item("DSC_UF").ToString) OrElse
                            Trim(oPub.GetValuecbo(grupoComboBox.SelectedItem, "")) <> Trim(.Item("DSC_GRUPO").ToString) OrElse
                            Trim(nr_doc2TextBox.Text) <> Trim(.Item("INSC_ESTADUAL").ToString) OrElse
                            Trim(nr_docTextBox.Text) <> Trim(.Item("NRO_DOCUMENTO").ToString) OrElse
                            Trim(contatoTextBox.Text) <> Trim(.Item("NOME_CONTATO").ToString) OrElse
                            Trim(oPub.GetValuecbo(tpDocComboBox.SelectedItem, "")) <> Trim(.Item("DSC_TIPO_DOCUMENTO").ToString) OrElse
                            Trim(oPub.GetValuecbo(setorComboBox.SelectedItem, "")) <> Trim(.Item("DSC_SETOR").ToString) OrElse
                            Trim(oPub.GetValuecbo(tpContComboBox.SelectedItem, "")) <> Trim(.Item("DSC_TIPO_CONTATO").ToString) OrElse
                            Trim(oPub.GetValuecbo(SexoComboBox.SelectedItem, "")) <> VerSexo(publica.oCliDataRow) OrElse
                            VerMilha() <> Trim(.Item("FLAG_MILHAGEM").ToString) OrElse
                            Trim(CartaoTextBox.Text) <> Trim(.Item("COD_EXTERNO").ToString) OrElse
                            flagindIE <> TorneRia.Publicas.GetValueDBNull(.Item("flag_indiedest"), "") Then
                            NeedUpdate = True
                        Else
                            NeedUpdate = False
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' An error shows a message and forces False, so the caller treats a failed comparison
            ' as "no changes".
            MessageBox.Show(Me, ex.Message, "Erro NeedUpdate", MessageBoxButtons.OK, MessageBoxIcon.Error)
            NeedUpdate = False
        End Try

    End Function

    ''' <summary>
    ''' Finds a customer and prepares the screen for it. sOnline "2" only accepts a numeric code.
    ''' Any other value runs the database search, and only "0" offers registration when nothing is
    ''' found. sTipo "C" or "A" selects which permission (351 or 564) registration needs. The value
    ''' returned is the local flag auto, not the function-name variable.
    ''' </summary>
    Private Function Pesquisar(ByVal pesquisaString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean
        Dim NovoCliente As New DataTable
        Dim sNewName As Formcli001.FormCli001
        Dim sList, objPesq, sListRes, sForcaCadastro As New String(String.Empty)
        Dim nLoop As Integer
        Dim nResultado As Integer
        Dim bConsultaSpc As Boolean
        Dim bOk As Boolean
        Dim sTpAutoriz As String
        Dim auto As Boolean
        Try

            ' Pesquisar is used below as a working "still allowed" flag through the checks; the
            ' value actually returned is auto.
            Pesquisar = False
            bOk = False
            nResultado = 0
            nLoop = 0

            ' The store's "Filtro/Setor" setting limits the search to certain sectors.
            ' "Identificacao/Forca Cadastro" defaults to "S" when empty and is upper-cased before
            ' it is compared.
            Configuracao(Me, "Filtro", "Setor", sList, ProPublicas.ConfiguracaoEnum.VARCHAR, String.Empty, sCodLoja, _tpConexao, "R")
            Configuracao(Me, "Identificacao", "Forca Cadastro", sForcaCadastro, ProPublicas.ConfiguracaoEnum.VARCHAR, String.Empty, sCodLoja, _tpConexao, "R")

            If sForcaCadastro = "" Then sForcaCadastro = "S"
            sForcaCadastro = sForcaCadastro.ToUpper

            auto = False
            oPub.FuncaoString = "PesquisaCliente"


            ' Any previously loaded customer is discarded before searching, both the row and the
            ' structure kept by oPub.StructureManager, so a failed search leaves nothing behind.
            publica.oCliDataRow = Nothing
            oPub.StructureManager("E", "C", Nothing)
            publica.sCodCliente = String.Empty

            ' Turns the sector setting into a quoted SQL list. With commas, the loop takes as many
            ' items as objSTR.Occurs counts commas after objAUX.AjeitaPath and joins them as
            ' 'A','B'; a single value such as 5 becomes '5'.
            If sList <> String.Empty Then
                If sList.IndexOf(",") >= 0 Then
                    objAUX.AjeitaPath(sList, ",")
                    objPesq = String.Empty
                    For nPos As Integer = 0 To objSTR.Occurs(sList, ",") - 1
                        If nPos > 0 Then
                            objPesq = objPesq & ","
                        End If
                        objPesq = objPesq & "'" & objSTR.RetString(sList, ",", nPos + 1) & "'"
                    Next
                    sList = objPesq
                Else
                    sList = "'" & sList & "'"
                End If
            End If

            ' An empty search string could return every customer, so the user must confirm first;
            ' No is the default button.
            If sOnline <> "2" Then
                If pesquisaString.Trim = "" Then
                    If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        bOk = True
                    Else
                        bOk = False
                    End If
                Else
                    bOk = True
                End If

                If bOk Then
                    ' PesquisaCliente fills publica.oCliDataRow and codClienteString, and it also
                    ' receives nLoop, the sector list and bConsultaSpc; a False result leads to
                    ' the not-found branch below.
                    bOk = PesquisaCliente(Me, pesquisaString, publica.oCliDataRow, GenericConnection, codClienteString, nLoop, sList, bConsultaSpc)

                    If bOk Then
                        ' The found row is registered with oPub.StructureManager and shown on the
                        ' form before any block or limit check runs, so the screen shows the
                        ' customer even if a check later rejects it.
                        oPub.StructureManager("I", "C", publica.oCliDataRow)
                        PreencheForm(publica.oCliDataRow, "C")
                        publica.sCodCliente = publica.oCliDataRow.Item("COD_CLIENTE")
                        Pesquisar = True


                        ' Convênio customers skip the block, limit and due-date checks: F8 is
                        ' enabled, focus moves to F12 and auto becomes True.
                        If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.CONVENIO Then
                            auto = True
                            f8Button.Enabled = True
                            f12Button.Focus()
                        Else
                            ' A customer with status "B" is blocked and continues only if
                            ' AutorizarClienteBloqueado returns True for the current user and
                            ' store.
                            If publica.oCliDataRow.Item("STATUS_CLIENTE") = "B" Then
                                Pesquisar = AutorizarClienteBloqueado(sUser, drEmpresa.Item("COD_LOJA"), False)
                            End If

                            If Pesquisar Then
                                sListRes = String.Empty
                                ' The limit check only applies to customer types other than
                                ' NORMAL; a VerLim result of zero or less counts as over the
                                ' limit, but it only warns and does not stop the search.
                                If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") <> Auxiliar.tipoClienteEnum.NORMAL AndAlso oPub.VerLim("C", 0, sListRes) <= 0 Then
                                    MessageBox.Show(Me, "Limite De Credito do Cliente Superado." & vbCrLf & "Debito: " & publica.oDadosCli.cliDebito & " Limite: " & publica.oDadosCli.cliLimite,
                                                          "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    _bLimite = True ' se o limite foi extrapolado habilita a opção de forma pagamento tipo internet (despacho)
                                End If

                                ' The due-date check runs when there is a due date or any debt.
                                ' VerVencimento's result can still reject the customer; a missing
                                ' due date is passed as Nothing and missing grace days as 0.
                                If publica.oCliDataRow.Item("DTA_VENCIMENTO") IsNot DBNull.Value OrElse publica.oDadosCli.cliDebito > 0 Then
                                    Pesquisar = publica.VerVencimento(publica.sCodCliente,
                                                                      TorneRia.Publicas.GetValueDBNull(publica.oCliDataRow.Item("DTA_VENCIMENTO"), Nothing),
                                                                      TorneRia.Publicas.GetValueDBNull(publica.oCliDataRow.Item("DIAS_CARENCIA"), 0),
                                                                      drEmpresa.Item("DTA_FATURAMENTO"),
                                                                      True,
                                                                      ProPublicas.sUser,
                                                                      ProPublicas.sCodLoja,
                                                                      Nothing)

                                End If
                            End If

                            ' A customer who passed every check gets the client box locked and all
                            ' fields disabled first; the branch below then re-enables what that
                            ' customer type may edit.
                            If Pesquisar Then
                                F6Button.Enabled = True
                                f8Button.Enabled = True
                                clienteTextBox.Enabled = False
                                HabilitaDesabilitaCampo(False)

                                ' PECULIAB and PESSOAJURIDICA customers continue with a dependent:
                                ' F12 is disabled, only the dependent and card boxes open, and
                                ' PrimeiroDep is called.
                                If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.PECULIAB OrElse publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.PESSOAJURIDICA Then
                                    f12Button.Enabled = False
                                    dependTextBox.Enabled = True
                                    CartaoTextBox.Enabled = True
                                    dependTextBox.Focus()
                                    PrimeiroDep()
                                Else
                                    ' Other types may edit their own data, so F7, F3 and the
                                    ' fields are enabled and dependent entry is closed.
                                    f7Button.Enabled = True
                                    f3Button.Enabled = True
                                    HabilitaDesabilitaCampo(True)
                                    dependTextBox.Enabled = False
                                    If publica.oCliDataRow.Item("flag_milhagem").ToString = "S" AndAlso publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliar.tipoClienteEnum.NORMAL AndAlso _bFidelidade = False Then
                                        ' For a NORMAL customer with flag_milhagem "S", when
                                        ' _bFidelidade is False, the previous FormPremio is
                                        ' disposed and a new modal one opens for this customer;
                                        ' _frmMilhas must already hold an instance because Dispose
                                        ' is called on it directly.
                                        _frmMilhas.Dispose()
                                        _frmMilhas = New FormPremio
                                        _frmMilhas._sCodCliente = publica.oCliDataRow.Item("COD_CLIENTE").ToString
                                        _frmMilhas._sNomeCliente = publica.oCliDataRow.Item("NOME_FANTASIA").ToString
                                        _frmMilhas._sUsuario = ProPublicas.sUser
                                        _frmMilhas.ShowDialog(Me)
                                    End If
                                    f12Button.Focus()
                                End If
                                auto = True
                            Else
                                ' Any rejection, whether blocked without authorisation or refused
                                ' by the due-date check, cancels the operation and leaves auto
                                ' False.
                                cancelaOperacao(False)
                            End If

                        End If

                    Else
                        ' Registration is only offered when sOnline is "0". It also requires that
                        ' the SPC lookup did not block the customer or that the "Forca Cadastro"
                        ' setting is "S".
                        If sOnline = "0" Then
                            'checagem se o usuario tem autorizacao
                            If Not bConsultaSpc OrElse sForcaCadastro = "S" Then
                                If sTipo.ToUpper = "C" Then
                                    ' When the user holds the permission for the type (351 for
                                    ' "C", 564 for "A"), the label jump skips the second check and
                                    ' goes to registration with nResultado still 0.
                                    If Not Autoriza_Modulo_Funcao(351, sUser, sCodLoja, GenericConnection, False, "", False) Then
                                        GoTo SemAutorizacao
                                    End If
                                End If

                                If sTipo.ToUpper = "A" Then
                                    If Not Autoriza_Modulo_Funcao(564, sUser, sCodLoja, GenericConnection, False, "", False) Then
                                        GoTo SemAutorizacao
                                    End If
                                End If

                                'se esta autorizado.. manda para tela de cadastro
                                GoTo ExecuteCadastro

' nResultado follows this scheme: 0 means registration may proceed, 2 means not authorised, 3
' means the user declined to register. Only 0 avoids cancelaOperacao below.
SemAutorizacao:
                                nResultado = 2
                                sTpAutoriz = sTipo
                                Select Case sTpAutoriz

                                    Case "C"
                                        ' The same permission is checked a second time; only if it
                                        ' now passes does nResultado go back to 0.
                                        If Autoriza_Modulo_Funcao(351, sUser, sCodLoja, GenericConnection, False, "", False) Then
                                            nResultado = 0
                                        End If

                                    Case "A"
                                        If Autoriza_Modulo_Funcao(564, sUser, sCodLoja, GenericConnection, False, "", False) Then
                                            nResultado = 0
                                        End If

                                End Select

' Registration is offered only when permitted and a name was typed. With an empty client box and
' nResultado 0, nothing is offered and the jump to Fim skips cancelaOperacao.
ExecuteCadastro:
                                If nResultado = 0 AndAlso clienteTextBox.Text <> String.Empty Then
                                    If MessageBox.Show(Me, "Cliente Não localizado, Cadastrar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        ' FormCli001 opens in identification mode with the typed
                                        ' name filled in; permission 616 decides whether it may
                                        ' save a customer with a blank CNPJ/CPF.
                                        sNewName = New Formcli001.FormCli001 With {.bIden = True}
                                        sNewName.bCgCpfBranco = Autoriza_Modulo_Funcao(616, sUser, sCodLoja, GenericConnection, False, "", False)
                                        sNewName.sNomeIden = clienteTextBox.Text
                                        sNewName.ShowDialog(Me)
                                        ' After the registration dialog closes, CoPesquisar runs
                                        ' the search again with the same string, using bOk, nLoop,
                                        ' Pesquisar and auto.
                                        CoPesquisar(bOk, pesquisaString, nLoop, Pesquisar, auto)
                                        ' _bNovoCliente makes NeedUpdate compare fields even when
                                        ' a dependent address is in use.
                                        _bNovoCliente = True
                                    Else
                                        nResultado = 3
                                    End If

                                End If

                                If nResultado = 0 Then
                                    GoTo Fim
                                Else
                                    cancelaOperacao(False)
                                End If

                            Else
                                'SE ESTA AQUI, E PORQUE CONSULTOU SPC E ESTA NEGATIVADO
                                cancelaOperacao(False)
                            End If
                        Else
                            ' When sOnline is neither "0" nor "2", a customer not found cannot be
                            ' registered here, so the operation is cancelled.
                            cancelaOperacao(False)
                        End If
                    End If

                End If
            Else

                ' With sOnline "2" there is no database lookup: the typed value is accepted as the
                ' customer code once objAUX.TestNumero confirms it is numeric.
                codClienteString = pesquisaString.Trim
                If objAUX.TestNumero(pesquisaString, "C", "S") Then
                    codClienteString = Trim(pesquisaString)
                    publica.sCodCliente = codClienteString
                    ' Entry moves straight to the dependent box with F12 disabled, as for PECULIAB
                    ' and PESSOAJURIDICA customers above.
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    clienteTextBox.Enabled = False
                    f8Button.Enabled = True
                    f12Button.Enabled = False
                    auto = True
                Else
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
Fim:
        Catch ex As Exception
            ' Errors, including those from HabilitaDesabilitaCampo, are rethrown with "Pesquisar"
            ' prefixed; in that case no value is returned to the caller.
            Throw New Exception("Pesquisar" & vbCrLf & ex.Message)
        End Try
        ' The result is auto, which is True for a convênio customer, for a customer who passed all
        ' checks, for an accepted numeric code, or for a value set by CoPesquisar.
        Return auto
    End Function

End Class
