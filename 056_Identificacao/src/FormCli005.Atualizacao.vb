' Handles the client-identification form's record work: loading the first dependent of the current
' client, saving the client's edited fields to the database, and filling address fields from a
' postal-code lookup. PrimeiroDep reads the dependent, checks the user's permission, and fills the
' form through PreencheForm and oPub.StructureManager. If that dependent has a dependent of its
' own, the form switches to that one. UpdateRow writes TB_CLIENTE first and only then touches the
' loyalty and contact tables, reusing one command object, then copies the saved values back into
' publica.oCliDataRow so later saves compare against them.
Imports TorneRia
Imports Auxiliares
Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form
#Region "Methods"

    ''' <summary>
    ''' Loads the first row returned for codClienteString into publica.oDepDataRow, decides whether
    ''' dependent editing is allowed, warns about credit limit and card remarks, and leaves focus on
    ''' dependTextBox. It does nothing when the read fails or returns no rows.
    ''' </summary>
    Private Sub PrimeiroDep()
        Dim bAutorizaDep As Boolean
        Dim oSql As New Conexao.GenericCommand
        Dim oDT As New DataTable
        Dim sLimite As String = New String(String.Empty)
        Dim sFlag As String = New String(String.Empty)
        Dim sUser As String = New String(String.Empty)
        Dim sTipo As String = New String(String.Empty)
        Try
            oSql.Connection = Conexao.GenericCommand.GenericConnection
            ' The query text comes entirely from TorneRia.ComandoTxt; only its first row is used
            ' below.
            oSql.CommandText = TorneRia.ComandoTxt.selectDependProperty(codClienteString, String.Empty, "A"c, "AB")
            If _oADO.GenericReadSql(oDT, oSql, "Dependente", Nothing, True) Then
                If (oDT.Rows.Count > 0) Then

                    Try
                        sUser = Almevik.ProPublicas.sUser
                        sTipo = _sTipo
                        ' Permission is checked per form type: type "C" uses function 352 and type
                        ' "A" uses 565, both against the logged-in store code. Any other _sTipo
                        ' value skips both checks and is authorized.
                        If sTipo.ToUpper = "C" AndAlso Not Conexao.Permissao.Autoriza_Modulo_Funcao(352, sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False) Then
                            sFlag = "N"
                        ElseIf sTipo.ToUpper = "A" AndAlso Not Conexao.Permissao.Autoriza_Modulo_Funcao(565, sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False) Then
                            sFlag = "N"
                        Else
                            ' Reached when the type's primary permission passed, or when the type
                            ' is neither "A" nor "C".
                            bAutorizaDep = True
                            sFlag = "S"
                        End If

                        ' When the primary check fails, a second permission (564 for "A", 351 for
                        ' "C") is tried against the company row's COD_LOJA. Its result alone
                        ' decides bAutorizaDep.
                        If sFlag = "N" Then
                            If sTipo.ToUpper = "A" Then
                                bAutorizaDep = Conexao.Permissao.Autoriza_Modulo_Funcao(564, Almevik.ProPublicas.sUser, drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False)
                            ElseIf sTipo.ToUpper = "C" Then
                                bAutorizaDep = Conexao.Permissao.Autoriza_Modulo_Funcao(351, Almevik.ProPublicas.sUser, drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False)
                            End If
                        End If
                    Catch ex As Exception
                        ' Any error while checking permissions falls back to denying dependent
                        ' editing, and loading continues.
                        sFlag = "N"
                        bAutorizaDep = False
                    End Try

                    ' The dependent is registered with oPub as structure "D" and shown on the form
                    ' before the dependent-of-dependent lookup, so its fields stay visible even if
                    ' that lookup finds nothing.
                    publica.oDepDataRow = oDT.Rows(0)
                    oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)
                    PreencheForm(publica.oDepDataRow, "D"c)
                    '------------------------
                    'Pega o Codigo do dependente
                    '--------------------------
                    publica.sCodDependente = publica.oDepDataRow("COD_DEPENDENTE")
                    ' Looks for a dependent of this dependent. The result lands in
                    ' publica.oDepDepDataRow, and Nothing there means there is none.
                    Diversos.pesquisaDepDep(codClienteString, publica.oDepDataRow("COD_CONSUMIDOR"), "", publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, _oADO, False, "")
                    ' With a second-level dependent, structure "E" is loaded and checked instead
                    ' of "D", and the form ends up showing that record.
                    If Not publica.oDepDepDataRow Is Nothing Then
                        '---------------------
                        'carrega Dados de DependeneChild
                        '-------------------------
                        oPub.StructureManager("I"c, "E"c, publica.oDepDepDataRow)
                        ' A negative VerLim result means the limit is exceeded. _bLimite set to
                        ' True suppresses the warning, which shows depDebito and depLimite from
                        ' publica.oDadosCli.
                        If oPub.VerLim("E"c, 0, sLimite) < 0 And Not _bLimite Then
                            MessageBox.Show(Me, "Limite De Credito do Dependente do Dependente Superado." + vbNewLine + "Debito: " + publica.oDadosCli.depDebito + " Limite: " + publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If publica.oDepDepDataRow("observacao").ToString() <> String.Empty Then
                            MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " + vbNewLine + publica.oDepDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        '---------------------
                        'Preenche Form Depedente Child
                        '-------------------------
                        PreencheForm(publica.oDepDepDataRow, "E"c)
                        ' Overwrites the code set just above, so publica.sCodDependente ends up as
                        ' the deepest dependent found.
                        publica.sCodDependente = publica.oDepDepDataRow("COD_DEPENDENTE")
                    Else
                        '---------------------
                        'carrega Dados de Dependent
                        '-------------------------

                        oPub.StructureManager("I"c, "D"c, publica.oDepDataRow)
                        ' Same limit and remark checks as the "E" branch, applied to the
                        ' first-level dependent after re-registering it as "D".
                        If oPub.VerLim("D"c, 0, sLimite) < 0 AndAlso Not _bLimite Then
                            MessageBox.Show(Me, "Limite De Credito do Dependente Superado." + vbNewLine + "Debito: " + publica.oDadosCli.depDebito + " Limite: " + publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If publica.oDepDataRow("observacao").ToString() <> String.Empty Then
                            MessageBox.Show(Me, "Cartão / Situação do Dependente:" + vbNewLine + publica.oDepDataRow("observacao").ToString(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                    ' The permission result is handed on only after the form has been filled. The
                    ' dependent box is then enabled with its text selected for immediate
                    ' overwrite.
                    DepFimFuncao(bAutorizaDep)
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    dependTextBox.Select()
                    dependTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            ' Rethrows with a method tag in front of the original message, so the caller sees
            ' where the failure came from.
            Throw New Exception("PriemiroDep" + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Any exception raised during closing is shown to the user rather than
    ''' propagated.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A positive defaultNumberInteger is used directly as SelectedIndex, and an index past the
    ''' list end raises an error that is rethrown with the method tag. With the default 0, a
    ''' selection is made only if the list contains an empty-string item. Negative values, or an
    ''' empty list, leave the selection unchanged.
    ''' </summary>
    Public Sub setComboDefault(objComboBox As ComboBox, Optional defaultNumberInteger As Integer = 0)

        Try
            If objComboBox.Items.Count > 0 AndAlso defaultNumberInteger > 0 Then
                objComboBox.SelectedIndex = defaultNumberInteger
            ElseIf objComboBox.Items.Count > 0 AndAlso defaultNumberInteger = 0 AndAlso objComboBox.Items.IndexOf("") >= 0 Then
                ' Selects the last item, not the blank item's position. For example, items {"SP",
                ' "RJ", ""} give index 2, while {"", "SP"} gives index 1.
                objComboBox.SelectedIndex = objComboBox.Items.Count - 1
            End If
        Catch ex As Exception
            Throw New Exception("setComboDefault" + vbNewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the form's client fields to TB_CLIENTE for codClienteString. Only when that write
    ''' succeeds does it update the loyalty flag, the contact row and the in-memory client row, then
    ''' return True. On failure it shows a message and returns False.
    ''' </summary>
    Private Function UpdateRow() As Boolean
        '-----------------------------
        'Classes Locais
        '-----------------------------
        Dim cmdUpdate As New SqlClient.SqlCommand
        Dim oSql As New Conexao.GenericCommand
        '------------------------------
        'Variaveis
        '-----------------------------
        Dim cpfCnpj As String
        Dim cep As String
        Dim sCommand As String
        Dim char_Code As Char

        ' The CPF/CNPJ keeps any "." characters, while the postal code has "-" and "." removed.
        ' For example, "01001-000" is stored as "01001000".
        cpfCnpj = nr_cfcpfTextBox.Text.Replace("-", "").Replace("/", "")
        cep = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")

        sCommand = "Update TB_CLIENTE SET CNPJ_CPF=@cnpjcpf," &
            "NRO_CEP=@nrocep,NOME_LOGRADOURO=@nomeLogradouro, " &
            "NRO_IMOVEL=@nroimovel, COMPLEMENTO=@complemento, BAIRRO=@bairro, " &
            "MUNICIPIO=@municipio, UF=@uf, INSC_ESTADUAL=@inscEstadual, " &
            "COD_TIPO_DOCUMENTO=@codTipoDocumento, NRO_DOCUMENTO=@nroDocumento, " &
            "NRO_DDD=@nroDDD, NRO_fone=@nroTel, NRO_FAX=@nroFax, NRO_Celular=@nroCel, " &
            "DTA_NASCIMENTO=@dtaNasc, "

        ' Sector and group are written only while the stored value is null or empty, so once set
        ' they cannot be changed from this form. The same test must guard the matching parameters
        ' below, or the command and its parameters fall out of step.
        If publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow("COD_SETOR").ToString() = String.Empty Then
            sCommand += "COD_SETOR=@codSetor, "
        End If

        If publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow("COD_GRUPO").ToString() = String.Empty Then
            sCommand += "COD_GRUPO=@codGrupo, "
        End If

        sCommand += "COD_LOJA=@CODLOJA, COD_USER=@CODUSER, FLAG_MILHAGEM=@MILHAGEM, FLAG_SEXO=@FLAGSEXO," &
                    " COD_EXTERNO=@CODEXTERNO, DTA_ALTERACAO=GETDATE() Where COD_CLIENTE=@codCliente"

        oSql.Connection = Conexao.GenericCommand.GenericConnection
        oSql.CommandText = sCommand
        With oSql.Parameters
            .AddWithValue("@cnpjcpf", cpfCnpj)
            ' Non-numeric postal codes and house numbers are saved as NULL rather than as text.
            .AddWithValue("@nrocep", IIf(objAUX.TestNumero(cep), cep, DBNull.Value))
            .AddWithValue("@nomeLogradouro", ds_endTextBox.Text)
            .AddWithValue("@nroimovel", IIf(objAUX.TestNumero(nro_imovelTextBox.Text), nro_imovelTextBox.Text, DBNull.Value))
            .AddWithValue("@complemento", ds_complTextBox.Text)
            .AddWithValue("@bairro", ds_bairTextBox.Text)
            .AddWithValue("@municipio", ds_municTextBox.Text)
            .AddWithValue("@uf", Diversos.GetCodTab(ufComboBox.SelectedItem, "UF", DBNull.Value))
            .AddWithValue("@inscEstadual", nr_doc2TextBox.Text)
            .AddWithValue("@codTipodocumento", Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value))
            .AddWithValue("@nroDocumento", nr_docTextBox.Text)
            .AddWithValue("@nroTel", nr_foneTextBox.Text)
            ' An invalid birth date from the masked box becomes NULL. A valid one is converted by
            ' _oData.CToS before being sent.
            If objAUX.TestData(dt_nscMaskedTextBox.Text) Then
                .AddWithValue("@dtaNasc", _oData.CToS(dt_nscMaskedTextBox.Text))
            Else
                .AddWithValue("@dtaNasc", DBNull.Value)
            End If
            .AddWithValue("@nroDDD", nr_DDDTextBox.Text)
            .AddWithValue("@nroFax", nr_faxTextBox.Text)
            .AddWithValue("@nroCel", nr_celTextBox.Text)
            ' Mirrors the condition that added COD_SETOR and COD_GRUPO to the SQL text.
            If publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow("COD_SETOR").ToString() = String.Empty Then
                .AddWithValue("@codSetor", Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value))
            End If
            If publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow("COD_GRUPO").ToString() = String.Empty Then
                .AddWithValue("@codGrupo", Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value))
            End If
            .AddWithValue("@codCliente", codClienteString)
            ' Without a company row the store code is saved as NULL. The modifying user always
            ' comes from Almevik.ProPublicas.
            If drEmpresa IsNot Nothing Then
                .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
            Else
                .AddWithValue("@CODLOJA", DBNull.Value)
            End If
            .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
            If MilhagemCheckBox.Checked Then
                .AddWithValue("@MILHAGEM", "S")
            Else
                .AddWithValue("@MILHAGEM", "N")
            End If
            ' Only the combo texts "FEMININO" and "MASCULINO" (in any case) map to F and M. No
            ' selection or any other text stores NULL.
            If Not SexoComboBox.SelectedItem Is Nothing = True AndAlso SexoComboBox.SelectedItem.ToUpper = "FEMININO" Then
                '-----------------------
                'Seta Sexo Feminino
                '-----------------------
                .AddWithValue("@FLAGSEXO", "F")
            ElseIf Not SexoComboBox.SelectedItem Is Nothing = True AndAlso SexoComboBox.SelectedItem.ToUpper = "MASCULINO" Then
                '---------------
                'Seta sexo masculino
                '---------------
                .AddWithValue("@FLAGSEXO", "M")
            Else
                '--------------
                'Não Informado
                '-------------------
                .AddWithValue("@FLAGSEXO", DBNull.Value)
            End If
            '------------------------
            'Seta codigo Externo
            '-------------------------

            .AddWithValue("@CODEXTERNO", CartaoTextBox.Text.Trim())
        End With
        ' DTA_ALTERACAO is set by the server's GETDATE(), not by the client clock.
        If _oADO.GenericExecSqlNonQuery(oSql, True, False, True, True) Then
            '------------------------------
            'Update na milhagem no Principal
            ' Tem  que verificar o codigo do tipo 1 ou consumidor_Princ
            '------------------------------------
            Try
                ' The principal-consumer loyalty flag is mirrored only when VerMilha returns "S"
                ' and the client's type is CONSUMIDOR_PRINCIPAL. VerMilha is called again to
                ' supply the value. Errors in this step are swallowed, so they never undo or fail
                ' the main update.
                char_Code = VerMilha()
                If char_Code.ToString().ToUpper() = "S" AndAlso publica.oCliDataRow("cod_tipo_cliente") = Auxiliares.Auxiliar.tipoClienteEnum.CONSUMIDOR_PRINCIPAL Then
                    ' The same command object is reused, so its parameters are cleared before each
                    ' new statement to avoid leftover names from the previous one.
                    sCommand = "Update TB_COnsumidor_princ SET FLAG_MILHAGEM=@MILHAGEM Where COD_CLIENTE=@codCliente "
                    '-----------------------------------
                    'Remove os parametros
                    '-------------------------------
                    oSql.Parameters.RemoveAll()
                    oSql.CommandText = sCommand
                    With oSql.Parameters
                        .AddWithValue("@MILHAGEM", VerMilha())
                        .AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))
                    End With
                    _oADO.GenericExecSqlNonQuery(oSql, True, False, True, True)
                End If
            Catch ex As Exception

            End Try

            '---------------------------------
            'Insere Contato Adicional se a qualquer momento o campo for nulo.
            '---------------------------------------
            Try
                ' A stored contact sequence means a contact already exists, so it is updated in
                ' place, matched by client and sequence.
                If publica.oCliDataRow("NS_CONTATO") IsNot DBNull.Value Then
                    '-----------------------------------
                    'Update no contato com relacionamento do sequencial
                    '-------------------------
                    sCommand = "Update TB_CONTATO SET NOME_CONTATO=@nomeContato, COD_TIPO_CONTATO=@codTipoContato Where COD_CLIENTE=@codCliente And NS_CONTATO=@nsContato"
                    '-----------------------------------
                    'Remove os parametros
                    '-------------------------------
                    oSql.Parameters.RemoveAll()
                    oSql.CommandText = sCommand
                    With oSql.Parameters
                        .AddWithValue("@nomeContato", Trim(contatoTextBox.Text))
                        .AddWithValue("@codTipoContato", Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))
                        .AddWithValue("@nsContato", publica.oCliDataRow("NS_CONTATO"))
                    End With
                    _oADO.GenericExecSqlNonQuery(oSql, True, False, True, True)
                ElseIf tpContComboBox.Text <> String.Empty AndAlso contatoTextBox.Text <> String.Empty Then
                    '---------------------------------------
                    'Verificação se o Tipo e Contato  nao estão em branco
                    '-----------------------------------------------
                    '-----------------------------------
                    'Insert no contato inicial
                    '------------------------------
                    sCommand = "insert INTO TB_CONTATO (COD_CLIENTE, NOME_CONTATO, COD_TIPO_CONTATO, DSC_CONTATO, NS_CONTATO) " +
                                 "Values (@codCliente, @nomeContato, @codTipoContato, @dscContato, @nsContato)"
                    '-----------------------------------
                    'Remove os parametros
                    '-------------------------------
                    oSql.Parameters.RemoveAll()
                    ' Runs only when there is no stored sequence and both the contact type and
                    ' name are filled in. The new contact always gets sequence 1.
                    oSql.CommandText = sCommand
                    With oSql.Parameters
                        .AddWithValue("@nomeContato", contatoTextBox.Text)
                        .AddWithValue("@codTipoContato", Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))
                        ' The description column receives the visible text of the contact-type
                        ' combo, while the type column gets its code.
                        .AddWithValue("@dscContato", tpContComboBox.Text)
                        '--------------------------------------
                        'Coloca um na Sequencia
                        '--------------------------------
                        .AddWithValue("@nsContato", "1")
                    End With
                    If _oADO.GenericExecSqlNonQuery(oSql, True, False, True, True) Then
                        ' Recording sequence 1 in the in-memory row makes the next save take the
                        ' update branch instead of inserting again.
                        publica.oCliDataRow("NS_CONTATO") = 1
                    End If

                ElseIf contatoTextBox.Text = "" OrElse contatoTextBox.Text = String.Empty Then

                    ' With no sequence and an empty name, all TB_CONTATO rows for the client are
                    ' deleted, but only if the row shows a contact name is present.
                    If publica.oCliDataRow("NOME_CONTATO") IsNot DBNull.Value Then
                        sCommand = "Delete from tb_contato where cod_cliente = @codcliente"
                        '-----------------------------------
                        'Remove os parametros
                        '-------------------------------
                        oSql.Parameters.RemoveAll()
                        oSql.CommandText = sCommand
                        oSql.Parameters.AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))
                        _oADO.GenericExecSqlNonQuery(oSql, True, False, True, True)
                    End If

                End If
            Catch ex As Exception
                ' Contact errors are rethrown even though TB_CLIENTE has already been updated, so
                ' the caller can see an exception after a partial save.
                Throw New Exception("UpdateRow" + vbNewLine + ex.Message)
            End Try

            '--------------------------------
            'Ultimo Update
            '-----------------------------
            With publica.oCliDataRow
                ' Copies the saved values back into publica.oCliDataRow so later comparisons and
                ' the sector/group rules see the new state. Only the columns listed here are
                ' refreshed.
                .Item("CNPJ_CPF") = Trim(cpfCnpj)
                .Item("NRO_CEP") = Trim(cep)
                .Item("NOME_LOGRADOURO") = Trim(ds_endTextBox.Text)
                ' Val turns the numeric house-number text into a number for the row. Text that
                ' fails TestNumero becomes DBNull, matching what was sent to the database.
                .Item("NRO_IMOVEL") = IIf(objAUX.TestNumero(nro_imovelTextBox.Text), Val(Trim(nro_imovelTextBox.Text)), DBNull.Value)
                .Item("COMPLEMENTO") = Trim(ds_complTextBox.Text)
                .Item("BAIRRO") = Trim(ds_bairTextBox.Text)
                .Item("MUNICIPIO") = Trim(ds_municTextBox.Text)
                .Item("UF") = Diversos.GetCodTab(ufComboBox.SelectedItem, "UF", DBNull.Value)
                ' Because the row is not yet updated at this point, the same null-or-empty test
                ' still matches the one used when building the SQL.
                If publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse publica.oCliDataRow("COD_GRUPO").ToString() = String.Empty Then
                    .Item("COD_GRUPO") = Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value)
                End If
                .Item("INSC_ESTADUAL") = nr_doc2TextBox.Text
                .Item("COD_TIPO_DOCUMENTO") = Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value)
                .Item("NRO_DOCUMENTO") = Trim(nr_docTextBox.Text)
                If publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse publica.oCliDataRow("COD_SETOR").ToString() = String.Empty Then
                    .Item("COD_SETOR") = Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value)
                End If
                .Item("COD_TIPO_CONTATO") = Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value)
                .Item("NOME_CONTATO") = Trim(contatoTextBox.Text)
            End With
            Return (True)
        Else
            ' Reached only when the TB_CLIENTE update reports failure. The contact and loyalty
            ' steps are then skipped.
            MessageBox.Show(Me, "Problemas na Atualização de Cadastro", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Fills blank address fields from a postal-code lookup when the code in nr_cepTextBox differs
    ''' from the one stored on the loaded dependent or, failing that, on the client. Fields the user
    ''' already typed are never overwritten.
    ''' </summary>
    Private Sub VerificaCep()
        '----------------------------
        'Variaveis
        '------------------------------
        Dim str_cep As String = New String(String.Empty)
        Dim oStructCep As New Auxiliar.CEP

        Try
            ' The dependent's stored code takes priority over the client's. A null value is read
            ' as an empty string.
            If Not publica.oDepDataRow Is Nothing Then
                str_cep = GetValueDBNull(publica.oDepDataRow("NRO_CEP"), "").ToString()
            ElseIf Not publica.oCliDataRow Is Nothing Then
                str_cep = GetValueDBNull(publica.oCliDataRow("NRO_CEP"), "").ToString()
            End If
            '-----------------------------
            'Verificação do CEP
            '----------------------------------------------
            If _sCep.ToUpper = "S" AndAlso nr_cepTextBox.Text.Trim() <> String.Empty AndAlso str_cep <> nr_cepTextBox.Text.Trim() Then
                '--------------------------
                'Pega o CEP pela rotina nova(Api)
                '----------------------------------
                Try
                    ' The API lookup is tried first. A non-empty sErro triggers a second attempt
                    ' through VerificaCep_XML. Exceptions from either are swallowed, and the
                    ' fields are then filled only if oStructCep ended up with a code.
                    oStructCep = objAUX.VerificaCep_API(Me, nr_cepTextBox.Text.Trim())
                    If oStructCep.sErro <> String.Empty Then
                        oStructCep = objAUX.VerificaCep_XML(Me, nr_cepTextBox.Text.Trim())
                    End If
                Catch ex As Exception
                End Try
                '----------------------------
                'Verifica se Achou o CEP
                '-------------------------------------------
                If Not oStructCep.sCep Is Nothing AndAlso oStructCep.sCep <> String.Empty Then
                    ' Each of street, city, state and district is filled only while its control is
                    ' blank. Street, city and district pass through objSTR.PadL with widths 50, 30
                    ' and 25 and are then trimmed.
                    If ds_endTextBox.Text.Trim() = String.Empty Then
                        ds_endTextBox.Text = objSTR.PadL(oStructCep.sRua, 50, " ").Trim()
                    End If
                    If ds_municTextBox.Text.Trim() = String.Empty Then
                        ds_municTextBox.Text = objSTR.PadL(oStructCep.sCidade, 30, " ").Trim()
                    End If
                    If ufComboBox.Text.Trim() = String.Empty Then
                        ' The state returned by the lookup is shown by the display name that
                        ' GetNomeTab gives for it in the "UF" table.
                        ufComboBox.Text = Almevik.ProPublicas.GetNomeTab(oStructCep.sUf, "UF", String.Empty)
                    End If
                    If ds_bairTextBox.Text.Trim() = String.Empty Then
                        ds_bairTextBox.Text = objSTR.PadL(oStructCep.sBairro, 25, " ").Trim()
                    End If
                End If
            End If

        Catch ex As Exception
            ' Failures outside the lookup itself are reported to the user and not rethrown.
            MessageBox.Show(Me, ex.Message, "Erro VerificaCep", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
