' Implements the customer-lookup half of an identification form: it finds a customer, fills and
' locks the fields, and handles the cases where the customer is not found, blocked, over the
' credit limit or due. Pesquisar drives the flow. It reads two configuration values and clears the
' shared publica customer state. It then calls PesquisaCliente and either loads the row into the
' form or offers registration through FormCli001 followed by CoPesquisar. HabilitaDesabilitaCampo
' and LimpaForm set the editable and blank states, and NeedUpdate compares the edited fields
' against publica.oCliDataRow. GravarUf copies the TB_UF table from one connection to another.
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports TorneRia
Imports System.Math
Imports Almevik
Imports FormDep001
Imports FormCli001
Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every TB_UF row read through remoteCn into TB_UF on localCn, one insert per row,
    ''' reusing a single command object. Existing local rows are not removed first, and both
    ''' connections are untyped parameters, so they are bound late.
    ''' </summary>
    Private Sub GravarUf(ByVal remoteCn, ByVal localCn)

        Dim sCommand As New Conexao.GenericCommand
        Dim sADO As New GenericSql
        Dim drUF As DataRow
        Dim dtbUF As New DataTable


        sCommand.CommandText = "Select * from TB_UF"
        sCommand.Connection = remoteCn


        ' Inserts run only when the read succeeds. If GenericReadSql returns False, nothing is
        ' written locally.
        If sADO.GenericReadSql(dtbUF, sCommand, "UF") Then


            ' The command is repointed to the local connection only after the read has filled
            ' dtbUF, so the select has already run against the remote side.
            sCommand.Connection = localCn
            sCommand.CommandText = "Insert Into TB_UF (UF, DSC_UF )Values(@UF, @DSC_UF )"

            For Each drUF In dtbUF.Rows

                With sCommand.Parameters

                    .AddWithValue("@UF", drUF("UF"))
                    .AddWithValue("@DSC_UF", drUF("DSC_UF"))

                    sADO.GenericExecSqlNonQuery(sCommand)

                    ' Parameters are cleared after each execution, so the next row's AddWithValue
                    ' calls do not add a second @UF and @DSC_UF to the collection.
                    .Clear()

                End With

            Next


        End If

    End Sub

    ''' <summary>
    ''' Sets Enabled on the editable customer fields as a group. clienteTextBox and dependTextBox
    ''' are not touched here; Pesquisar sets them separately before and after calling this. Errors
    ''' are rethrown with the method name prefixed, so the caller decides how to show them.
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

        Catch ex As Exception
            Throw New Exception("Erro HabilitaDesabilitaCampo" & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the form to its empty state: white background, blank texts, zero-valued labels in
    ''' comma-decimal format, first item in the lookup combos and no sex selected. Unlike
    ''' HabilitaDesabilitaCampo, errors here are shown in a message box rather than rethrown.
    ''' </summary>
    Private Sub LimpaForm()

        Try

            AlterarCor(Color.White)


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
            ' pc_acrescLabel and pc_pgtdpLabel were blanked above and end with "0,00" from these
            ' later assignments.
            nr_carencLabel.Text = "0"
            empLimLabel.Text = "0,00"
            empDebLabel.Text = "0,00"
            empSldLabel.Text = "0,00"
            pc_dscLabel.Text = "0,00"
            pc_acrescLabel.Text = "0,00"
            pc_pgtdpLabel.Text = "0,00"
            id_dscLabel.Text = "N"

            setComboDefault(ufComboBox, 0)
            setComboDefault(grupoComboBox, 0)
            setComboDefault(setorComboBox, 0)
            setComboDefault(tpDocComboBox, 0)
            setComboDefault(tpContComboBox, 0)
            setComboDefault(tpContComboBox, 0)

            ' Index -1 leaves sex with no selection, whereas setComboDefault puts the other combos
            ' on item 0.
            SexoComboBox.SelectedIndex = -1

            MilhagemCheckBox.Checked = False

            ' Clearing the shared codes leaves later code with no selected customer, dependent or
            ' dependent-of-dependent.
            publica.sCodCliente = String.Empty
            publica.sCodDependente = String.Empty
            publica.sCodDepDep = String.Empty

            dt_nscMaskedTextBox.Clear()
            ' _bLimite is set by Pesquisar when the credit limit is exceeded. It is reset here so
            ' a new lookup starts without that flag.
            _bLimite = False
            CartaoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when a customer row is loaded and at least one edited field differs from
    ''' it after trimming. With no row it returns False. It also stays False when an existing
    ''' customer uses the dependent's address ("S") and a dependent row exists, because the
    ''' comparison block is skipped. On error it shows the message and returns False.
    ''' </summary>
    Private Function NeedUpdate() As Boolean

        Try

            Dim oRow As DataRow
            Dim sCEP As String
            Dim sCPFCNPJ As String

            NeedUpdate = False

            If publica.oCliDataRow Is Nothing Then Exit Function

            ' The comparison runs for a new customer, when the dependent-address flag is anything
            ' other than "S", or when no dependent row is loaded.
            If _bNovoCliente OrElse
                (_sEnderecoDependente <> "S") OrElse (publica.oDepDataRow Is Nothing) Then

                ' Mask characters are stripped so the typed document compares digit for digit with
                ' CNPJ_CPF. For example, 12.345.678/0001-90 becomes 12345678000190, and a CEP of
                ' 01.234-567 becomes 01234567.
                sCPFCNPJ = nr_cfcpfTextBox.Text.Replace(".", "").Replace("-", "").Replace("/", "")
                sCEP = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")

                '*CPF/CNPJ, DDD/TELEFONE, DDD/Celular, DDD/FAX, CEP, Endereço, Nº Imovel, Complemento, Bairro, Cidade, Uf, Grupo, Inscrição Estadual, CPF, Nome de contato, tipo do documento, Setor, Tipo de contato,Sexo,Milhagem

                oRow = publica.oCliDataRow

                ' OrElse stops at the first difference. Combo selections are compared by the text
                ' returned from GetValuecbo against the DSC_ columns, sex through VerSexo and
                ' mileage through VerMilha, rather than by codes.
                If (Trim(sCPFCNPJ) <> Trim(oRow("CNPJ_CPF").ToString)) OrElse
                   (Trim(nr_foneTextBox.Text) <> Trim(oRow("NRO_FONE").ToString)) OrElse
                    (Trim(nr_DDDTextBox.Text) <> Trim(oRow("NRO_DDD").ToString)) OrElse
                    (Trim(nr_celTextBox.Text) <> Trim(oRow("NRO_CELULAR").ToString)) OrElse
                    (Trim(nr_faxTextBox.Text) <> Trim(oRow("NRO_FAX").ToString)) OrElse
                    (Trim(sCEP) <> Trim(oRow("NRO_CEP").ToString)) OrElse
                    (Trim(ds_endTextBox.Text) <> Trim(oRow("NOME_LOGRADOURO").ToString)) OrElse
                    (Trim(nro_imovelTextBox.Text) <> Trim(oRow("NRO_IMOVEL").ToString)) OrElse
                    (Trim(ds_complTextBox.Text) <> Trim(oRow("COMPLEMENTO").ToString)) OrElse
                    (Trim(ds_bairTextBox.Text) <> Trim(oRow("BAIRRO").ToString)) OrElse
                    (Trim(ds_municTextBox.Text) <> Trim(oRow("MUNICIPIO").ToString)) OrElse
                    (Trim(oPub.GetValuecbo(ufComboBox.SelectedItem, "")) <> Trim(oRow("DSC_UF").ToString)) OrElse
                    (Trim(oPub.GetValuecbo(grupoComboBox.SelectedItem, "")) <> Trim(oRow("DSC_GRUPO").ToString)) OrElse
                    (Trim(nr_doc2TextBox.Text) <> Trim(oRow("INSC_ESTADUAL").ToString)) OrElse
                    (Trim(nr_docTextBox.Text) <> Trim(oRow("NRO_DOCUMENTO").ToString)) OrElse
                    (Trim(contatoTextBox.Text) <> Trim(oRow("NOME_CONTATO").ToString)) OrElse
                    (Trim(oPub.GetValuecbo(tpDocComboBox.SelectedItem, "")) <> Trim(oRow("DSC_TIPO_DOCUMENTO").ToString)) OrElse
                    (Trim(oPub.GetValuecbo(setorComboBox.SelectedItem, "")) <> Trim(oRow("DSC_SETOR").ToString)) OrElse
                    (Trim(oPub.GetValuecbo(tpContComboBox.SelectedItem, "")) <> Trim(oRow("DSC_TIPO_CONTATO").ToString)) OrElse
                         (Trim(oPub.GetValuecbo(SexoComboBox.SelectedItem, "")) <> VerSexo(publica.oCliDataRow)) OrElse
                         (VerMilha()) <> Trim(oRow("FLAG_MILHAGEM").ToString) OrElse
                    (Trim(CartaoTextBox.Text) <> Trim(oRow("COD_EXTERNO").ToString)) Then

                    Return True

                End If

                Return False

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NeedUpdate", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns True when a customer is found and accepted (or is a prospect), or, when sOnline is
    ''' "2", when the typed code is numeric. Only sOnline "0" offers registration when nothing is
    ''' found; any other value except "2" cancels. sTipo selects which permission applies to
    ''' registration.
    ''' </summary>
    Private Function Pesquisar(ByVal pesquisaString As String, ByVal sTipo As String, ByVal sOnline As String) As Boolean
        Dim bRet As Boolean
        Dim bRet2 As Boolean = False
        Dim oTable As New DataTable
        Dim bErro As Boolean
        Dim iPos, iDouble As Integer
        Dim sConfig As New String("")
        Dim sSetores As String = New String("")
        Dim sSetoresSql As String = New String("")
        Dim sForcaCadast As String = New String("")
        Dim bRest As Boolean

        Try

            bRest = False
            bRet = False
            iPos = 0
            iDouble = 0

            ' The Filtro/Setor setting restricts the search to the listed sectors. Forca Cadastro
            ' decides whether a restricted result may still go on to registration.
            Configuracao(Me, "Filtro", "Setor", sSetoresSql, ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, _tpConexao, "R")
            Configuracao(Me, "Identificacao", "Forca Cadastro", sForcaCadast, ConfiguracaoEnum.String, String.Empty, ProPublicas.sCodLoja, _tpConexao, "R")

            ' An empty setting counts as "S", and uppercasing makes "s" behave the same.
            If sForcaCadast = String.Empty Then sForcaCadast = "S"
            sForcaCadast = sForcaCadast.ToUpper

            Pesquisar = False

            oPub.FuncaoString = "PesquisaCliente"


            ' The previous customer is cleared before searching, so a failed lookup leaves no
            ' stale row or code behind.
            publica.oCliDataRow = Nothing
            oPub.StructureManager("E"c, "C"c, Nothing)
            publica.sCodCliente = String.Empty


            'Caso a configuração esteja cheia eu passo para a variavel de pesquisa
            If sSetoresSql <> String.Empty Then

                ' A comma list is turned into a quoted SQL list: each piece 1..Occurs is wrapped
                ' in single quotes and joined with commas. A single value such as 01 becomes '01'.
                If sSetoresSql.IndexOf(",") >= 0 Then
                    objAUX.AjeitaPath(sSetoresSql, ",")
                    sSetores = String.Empty
                    For i = 0 To objSTR.Occurs(sSetoresSql, ",") - 1
                        If i > 0 Then
                            sSetores &= ","
                        End If
                        sSetores &= "'" & objSTR.RetString(sSetoresSql, ",", i + 1) & "'"
                    Next
                    sSetoresSql = sSetores
                Else
                    sSetoresSql = "'" & sSetoresSql & "'"
                End If

            End If

            ' A blank search asks for confirmation first because it may take minutes. No is the
            ' default button, so pressing Enter aborts.
            If sOnline <> "2" Then

                If pesquisaString.Trim = "" Then
                    If MessageBox.Show(Me, "ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", "Atenção",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        bRet = True
                    Else
                        bRet = False
                    End If
                Else
                    bRet = True
                End If

                If bRet Then

                    ' On success, the code below reads the found row from publica.oCliDataRow. On
                    ' failure, bRest is consulted on the not-found path.
                    bRet = TorneRia.Diversos.PesquisaCliente(Me, pesquisaString, publica.oCliDataRow, GenericCommand.GenericConnection, codClienteString, iDouble, sSetoresSql, bRest)

                    If bRet Then
                        ' The row is registered with StructureManager and shown on the form before
                        ' the blocked, limit and due checks run. A customer that later fails those
                        ' checks is therefore already displayed when cancelaOperacao is called.
                        oPub.StructureManager("I"c, "C"c, publica.oCliDataRow)
                        PreencheForm(publica.oCliDataRow, "C")
                        publica.oCliDataRow = publica.oCliDataRow
                        publica.sCodCliente = publica.oCliDataRow("COD_CLIENTE")

                        bRet2 = True

                        ' Prospects skip the blocked, limit and due checks. They only get f8
                        ' enabled and the focus on f12.
                        If publica.oCliDataRow("COD_TIPO_CLIENTE") = tipoClienteEnum.Prospeccao Then

                            Pesquisar = True
                            f8Button.Enabled = True
                            f12Button.Focus()
                        Else


                            ' Status "B" means blocked. Continuing requires
                            ' AutorizarClienteBloqueado, and a refusal sets bRet2 False, which
                            ' leads to cancelaOperacao below.
                            If publica.oCliDataRow("STATUS_CLIENTE") = "B" Then
                                bRet2 = AutorizarClienteBloqueado(ProPublicas.sUser, drEmpresa("COD_LOJA"), False)
                            End If

                            If bRet2 Then

                                Dim sLim As String = String.Empty

                                ' Employees skip the limit check. VerLim at or below zero shows a
                                ' warning and sets _bLimite but does not stop the lookup.
                                If publica.oCliDataRow("COD_TIPO_CLIENTE") <> tipoClienteEnum.Funcionario AndAlso oPub.VerLim("C", 0, sLim) <= 0 Then
                                    MessageBox.Show(Me, "Limite De Credito do Cliente Superado." & vbNewLine &
                                                            "Debito: " & publica.oDadosCli.cliDebito & " Limite: " & publica.oDadosCli.cliLimite, "Atenção",
                                                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    _bLimite = True
                                End If

                                ' The due check runs when a due date is recorded or the debt is
                                ' positive; e.g. no date and debit 0 skips it. VerVencimento's
                                ' result decides whether the lookup continues.
                                If publica.oCliDataRow("DTA_VENCIMENTO") IsNot DBNull.Value OrElse CDbl(publica.oDadosCli.cliDebito) > 0 Then

                                    bRet2 = publica.VerVencimento(publica.sCodCliente, _
                                                                 GetValueDBNull(publica.oCliDataRow("DTA_VENCIMENTO"), Nothing), _
                                                                 GetValueDBNull(publica.oCliDataRow("DIAS_CARENCIA"), 0), _
                                                                 drEmpresa("DTA_FATURAMENTO"), True, _
                                                                 ProPublicas.sUser, ProPublicas.sCodLoja, Nothing)
                                End If

                            End If

                            If bRet2 Then
                                F6Button.Enabled = True
                                f8Button.Enabled = True

                                clienteTextBox.Enabled = False

                                HabilitaDesabilitaCampo(False)

                                ' Types 3 and 4 keep the customer fields locked, require a
                                ' dependent and select the first one through PrimeiroDep. All
                                ' other types unlock the fields and disable dependent entry.
                                If publica.oCliDataRow("COD_TIPO_CLIENTE") = 3 OrElse
                                    publica.oCliDataRow("COD_TIPO_CLIENTE") = 4 Then
                                    f12Button.Enabled = False
                                    dependTextBox.Enabled = True
                                    CartaoTextBox.Enabled = True

                                    dependTextBox.Focus()

                                    PrimeiroDep()

                                Else
                                    f7Button.Enabled = True
                                    f3Button.Enabled = True

                                    HabilitaDesabilitaCampo(True)

                                    dependTextBox.Enabled = False

                                    ' The mileage dialog opens only for type 1 customers flagged
                                    ' "S" when _bFidelidade is False. The previous instance is
                                    ' disposed and a fresh one is built each time.
                                    If (publica.oCliDataRow("flag_milhagem").ToString = "S" AndAlso publica.oCliDataRow("COD_TIPO_CLIENTE") = 1) AndAlso Not _bFidelidade Then
                                        _frmMilhas.Dispose()
                                        _frmMilhas = New FormPremio

                                        _frmMilhas._sCodCliente = publica.oCliDataRow("COD_CLIENTE").ToString
                                        _frmMilhas._sNomeCliente = publica.oCliDataRow("NOME_FANTASIA").ToString
                                        _frmMilhas._sUsuario = ProPublicas.sUser
                                        _frmMilhas.ShowDialog(Me)
                                    End If

                                    f12Button.Focus()
                                End If

                                Pesquisar = True
                            Else
                                cancelaOperacao(False)
                            End If
                        End If
                    Else
                        ' Only the "0" online mode can lead to registering a missing customer.
                        ' Otherwise the operation is cancelled.
                        If sOnline = "0" Then
                            ' When the search was restricted and forced registration is off, the
                            ' lookup ends here without offering registration.
                            If bRest AndAlso sForcaCadast <> "S" Then
                                cancelaOperacao(False)
                                Exit Try
                            End If
                            ' Type "C" needs function 351 and type "A" needs 564. Without
                            ' permission, control jumps to SEMPERMISSAO; with it, control jumps to
                            ' PULA with iPos still 0.
                            If sTipo.ToUpper = "C" Then
                                If Not Autoriza_Modulo_Funcao(351, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
GoTo SEMPERMISSAO
                                End If
                            End If
                            If sTipo.ToUpper = "A" Then
                                If Not Autoriza_Modulo_Funcao(564, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
GoTo SEMPERMISSAO
                                End If
                            End If
GoTo PULA
SEMPERMISSAO:
                            ' iPos is 0 to proceed, 2 when no permission is granted and 3 when the
                            ' user declines registration. The same function is checked again here,
                            ' and any grant puts iPos back to 0.
                            iPos = 2
                            Select Case sTipo
                                Case "C"
                                    If Autoriza_Modulo_Funcao(351, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                                        iPos = 0
                                    End If
                                Case "A"
                                    If Autoriza_Modulo_Funcao(564, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                                        iPos = 0
                                    End If
                            End Select
PULA:
                            ' Registration is also offered only when a name was typed in
                            ' clienteTextBox.
                            If iPos = 0 AndAlso clienteTextBox.Text <> String.Empty Then

                                If MessageBox.Show(Me, "Cliente Não localizado, Cadastrar ?", "Atenção",
                                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                                    ' FormCli001 opens in identification mode with the typed name.
                                    ' Permission 616 decides whether a blank CPF/CNPJ is allowed.
                                    ' After it closes, CoPesquisar repeats the search and sets the
                                    ' result, and the customer is marked as new for NeedUpdate.
                                    Dim frmCliente As New Formcli001.FormCli001 With {.bIden = True, .bCgCpfBranco = Autoriza_Modulo_Funcao(616, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)}
                                    frmCliente.sNomeIden = clienteTextBox.Text
                                    frmCliente.ShowDialog(Me)
                                    frmCliente.Dispose()

                                    CoPesquisar(bRet, pesquisaString, iDouble, bRet2, Pesquisar)

                                    _bNovoCliente = True

                                Else
                                    iPos = 3
                                End If
                            End If

                            ' Any non-zero iPos, meaning no permission or declined registration,
                            ' cancels the operation.
                            If iPos <> 0 Then
                                cancelaOperacao(False)
                            End If
                        Else
                            cancelaOperacao(False)
                        End If

                    End If
                End If
            Else
                ' In online mode no database lookup is made. The code only has to be numeric; it
                ' becomes the current customer code and dependent entry is opened.
                codClienteString = pesquisaString.Trim
                'Esse trecho a parte é pra validação de pesquisa via online
                If objAUX.TestNumero(pesquisaString, "C"c, "S"c) Then

                    codClienteString = Trim(pesquisaString)

                    publica.sCodCliente = codClienteString

                    dependTextBox.Enabled = True
                    dependTextBox.Focus()

                    clienteTextBox.Enabled = False
                    f8Button.Enabled = True
                    f12Button.Enabled = False
                    Pesquisar = True
                Else
                    MessageBox.Show(Me, "Necessário que Seja um Código Numérico Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            Exit Function

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the caller shows them.
            Throw New Exception("Pesquisar" & vbNewLine & ex.Message)

        End Try
    End Function

End Class
