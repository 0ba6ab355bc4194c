' Client-maintenance form logic that loads the client's first dependent, and any dependent of that
' dependent, into the form with credit-limit and card warnings. It also saves the edited client
' back to TB_CLIENTE, then updates the mileage flag and the contact record, and it sets combo
' defaults and closes the form. State is shared through TorneRia.publica. UpdateRow reads
' oCliDataRow to decide which columns to write and refreshes it after a successful save.
' PrimeiroDep sets oDepDataRow, oDepDepDataRow and sCodDependente. Errors in PrimeiroDep,
' setComboDefault and the contact step of UpdateRow are rethrown as new exceptions whose message
' is prefixed by the method label and CR/LF.
Imports Conexao
Imports System.Data.SqlClient
Imports FormDep001

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    '
    'Objetos para acesso a dados
    '
    '
    'Conversao
    '

    '
    'INstancia devido a ApoPubliacs
    '

    '
    'Declarações da classe
    '


    Private Sub PrimeiroDep()
        '
        '   Pesquisa Dependente e permite pesquisar dep do dep
        '
        Try

            ' bFlagSupervisor starts False. It becomes True when the first permission check
            ' passes, or when the fallback check for type A or C succeeds.
            Dim bFlagSupervisor As Boolean
            Dim oSqlCommand As New GenericCommand
            Dim dtDep As New DataTable
            Dim LimiteDouble As String = String.Empty
            Dim sSupervisor As String = String.Empty
            Dim sUser As String = String.Empty
            Dim sTipo As String = String.Empty

            oSqlCommand.Connection = GenericCommand.GenericConnection
            ' The query asks for the current client's dependents, and only the first returned row
            ' is used. If the read fails or finds no rows, nothing on the form changes.
            oSqlCommand.CommandText = TorneRia.ComandoTxt.selectDependProperty(codClienteString, String.Empty, "A"c, "AB")
            If _oADO.GenericReadSql(dtDep, oSqlCommand, "Dependente") Then
                If dtDep.Rows.Count > 0 Then

                    Try

                        sUser = Almevik.ProPublicas.sUser
                        sTipo = _sTipo
                        ' Type "C" is checked against function 352 and type "A" against 565, using
                        ' sCodLoja. Passing the check, or any other type, takes the Else branch
                        ' with "S". ToUpper is applied here, but the Select Case below compares
                        ' exactly, so a lowercase type that fails here falls to Case Else and
                        ' leaves the flag False.
                        If sTipo.ToUpper = "C" AndAlso Not Permissao.Autoriza_Modulo_Funcao(352, sUser, Almevik.ProPublicas.sCodLoja, GenericCommand.GenericConnection, False) Then
                            sSupervisor = "N"
                        ElseIf sTipo.ToUpper = "A" AndAlso Not Permissao.Autoriza_Modulo_Funcao(565, sUser, Almevik.ProPublicas.sCodLoja, GenericCommand.GenericConnection, False) Then
                            sSupervisor = "N"
                        Else
                            bFlagSupervisor = True
                            sSupervisor = "S"
                        End If

                        ' As a fallback, a second function (564 for A, 351 for C) is checked
                        ' against the store code in drEmpresa, and its result becomes the flag.
                        If sSupervisor = "N" Then
                            Select Case sTipo
                                Case "A"
                                    bFlagSupervisor = Permissao.Autoriza_Modulo_Funcao(564, Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), GenericCommand.GenericConnection, False)
                                Case "C"
                                    bFlagSupervisor = Permissao.Autoriza_Modulo_Funcao(351, Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), GenericCommand.GenericConnection, False)
                                Case Else
                                    ' fica como está o flag supervisor. 

                            End Select
                        End If
                    Catch oErrPermissao As Exception
                        ' Any exception during the permission checks denies supervisor rights
                        ' instead of aborting the dependent search.
                        sSupervisor = "N"
                        bFlagSupervisor = False
                    End Try

                    ' The first dependent row becomes the shared current dependent. It is
                    ' registered with oPub under "D" before PreencheForm fills the "D" fields.
                    TorneRia.publica.oDepDataRow = dtDep.Rows(0)
                    '
                    'Controlar variavel Publica para algumas funcoes, como Limite
                    '
                    oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)

                    PreencheForm(TorneRia.publica.oDepDataRow, "D")


                    ' sCodDependente holds the first dependent for now. It is overwritten below
                    ' when a dependent of the dependent is found, so it ends at the deepest level
                    ' loaded.
                    TorneRia.publica.sCodDependente = TorneRia.publica.oDepDataRow("COD_DEPENDENTE")

                    ' The second-level search uses the first dependent's COD_CONSUMIDOR. The
                    ' branch below depends on whether oDepDepDataRow is Nothing afterward.
                    TorneRia.Diversos.pesquisaDepDep(codClienteString, TorneRia.publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty, TorneRia.publica.oDepDepDataRow, GenericCommand.GenericConnection, _oADO, False)

                    ' With a second-level dependent, its limit ("E") and observation are checked
                    ' and it fills the "E" fields. Otherwise the first dependent is registered
                    ' again under "D" and its limit checked. Both warnings read debit and limit
                    ' from oDadosCli.
                    If Not TorneRia.publica.oDepDepDataRow Is Nothing Then
                        oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                        ' The warning appears only when VerLim is negative and _bLimite is False.
                        ' For example, -50 with _bLimite False shows it, while any result with
                        ' _bLimite True shows nothing. Because And is used, VerLim is still called
                        ' when _bLimite is True.
                        If oPub.VerLim("E", 0D, LimiteDouble) < 0 And Not _bLimite Then
                            MessageBox.Show(Me, "Limite De Credito do Dependente do Dependente Superado." & Chr(13) & Chr(10) & "Debito: " & TorneRia.publica.oDadosCli.depDebito & " Limite: " & TorneRia.publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' A non-empty observacao is shown as a card/situation notice for the
                        ' dependent of the dependent.
                        If TorneRia.publica.oDepDepDataRow("observacao").ToString <> String.Empty Then
                            MessageBox.Show(Me, "Cartão / Situação do Dependente do Dependente: " & Chr(13) & Chr(10) & TorneRia.publica.oDepDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If


                        PreencheForm(TorneRia.publica.oDepDepDataRow, "E")
                        TorneRia.publica.sCodDependente = TorneRia.publica.oDepDepDataRow("COD_DEPENDENTE")
                    Else
                        oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)
                        If oPub.VerLim("D", 0D, LimiteDouble) < 0 AndAlso Not _bLimite Then
                            MessageBox.Show(Me, "Limite De Credito do Dependente Superado." & Chr(13) & Chr(10) & "Debito: " & TorneRia.publica.oDadosCli.depDebito & " Limite: " & TorneRia.publica.oDadosCli.depLimite, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        ' The same observation notice is shown for the first dependent when no
                        ' second level exists.
                        If TorneRia.publica.oDepDataRow("observacao").ToString <> String.Empty Then
                            MessageBox.Show(Me, "Cartão / Situação do Dependente:" & Chr(13) & Chr(10) & TorneRia.publica.oDepDataRow("observacao").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                    ' DepFimFuncao receives the supervisor flag only after the form and shared
                    ' rows are filled.
                    DepFimFuncao(bFlagSupervisor)

                    ' Focus returns to the dependent box with its text selected, so typing
                    ' replaces the current code.
                    dependTextBox.Enabled = True
                    dependTextBox.Focus()
                    dependTextBox.Select()
                    dependTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            ' The label is rethrown exactly as spelled, "PriemiroDep".
            Throw New Exception("PriemiroDep" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Sub

    Private Sub Sair()
        '
        '   Sai da Tela
        '
        Try
            ' Errors on closing are shown to the user rather than propagated.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    'Funcao que Seleciona o Default dos combos, uso de propriedade Tag, se nao no Tag ultimo item,
    'para nao se enganar, com feito no passado.
    '
    Public Sub setComboDefault(ByVal objComboBox As ComboBox, Optional ByVal defaultNumberInteger As Integer = 0)
        Try

            ' A positive index is selected directly; an out-of-range index raises an error that is
            ' rethrown with the method label. With 0 and an empty-string item present, the last
            ' item is chosen: items "A","B","" give index 2. With 0 and no empty item, or with a
            ' negative value, the selection is left unchanged.
            If objComboBox.Items.Count > 0 AndAlso defaultNumberInteger > 0 Then
                objComboBox.SelectedIndex = defaultNumberInteger

            ElseIf objComboBox.Items.Count > 0 AndAlso defaultNumberInteger = 0 AndAlso objComboBox.Items.IndexOf("") >= 0 Then
                objComboBox.SelectedIndex = objComboBox.Items.Count - 1
            End If
        Catch ex As Exception
            Throw New Exception("setComboDefault" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the TB_CLIENTE update succeeds; the mileage and contact writes and
    ''' the refresh of oCliDataRow follow it. Returns False after a message when that update fails.
    ''' </summary>
    Private Function UpdateRow() As Boolean

        Dim oSqlCommand As New SqlClient.SqlCommand
        Dim sCNPJCPF, sNumeroCEP, sSQL, sUF As String

        Dim oSqlCommand2 As New GenericCommand

        ' Only "-" and "/" are removed from the document number, so "123.456.789-01" becomes
        ' "123.456.78901". The CEP also loses dots, so "12.345-678" becomes "12345678".
        sCNPJCPF = nr_cfcpfTextBox.Text.Replace("-", "").Replace("/", "")
        sNumeroCEP = nr_cepTextBox.Text.Replace("-", "").Replace(".", "")
        sUF = String.Empty
        ' sUF starts empty and is passed to VerificarDadosAdicionais. If it is still empty
        ' afterward, @uf is sent as NULL.
        VerificarDadosAdicionais(sUF)


        sSQL = "Update TB_CLIENTE SET CNPJ_CPF=@cnpjcpf,NRO_CEP=@nrocep,NOME_LOGRADOURO=@nomeLogradouro, " & _
                "NRO_IMOVEL=@nroimovel, COMPLEMENTO=@complemento, BAIRRO=@bairro, MUNICIPIO=@municipio, " & _
                "UF=@uf, INSC_ESTADUAL=@inscEstadual, COD_TIPO_DOCUMENTO=@codTipoDocumento, " & _
                "NRO_DOCUMENTO=@nroDocumento, NRO_DDD=@nroDDD, NRO_fone=@nroTel, " & _
                "NRO_FAX=@nroFax, NRO_Celular=@nroCel, DTA_NASCIMENTO=@dtaNasc, "

        ' COD_SETOR and COD_GRUPO enter the SET only when the loaded row has them NULL or empty,
        ' so existing values are not replaced from the form. The same tests decide the parameters
        ' and the row refresh, and all three must stay in sync.
        If TorneRia.publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_SETOR").ToString = String.Empty Then
            sSQL &= "COD_SETOR=@codSetor, "
        End If

        If TorneRia.publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_GRUPO").ToString = String.Empty Then
            sSQL &= "COD_GRUPO=@codGrupo, "
        End If

        ' DTA_ALTERACAO takes the server clock through GETDATE(), not a client-side date.
        sSQL &= "COD_LOJA=@CODLOJA, " & _
                "COD_USER=@CODUSER, FLAG_MILHAGEM=@MILHAGEM, FLAG_SEXO=@FLAGSEXO, COD_EXTERNO=@CODEXTERNO, " & _
                "FLAG_INDIEDEST=@FLAGINDIEDEST, " & _
                "DTA_ALTERACAO=GETDATE() Where COD_CLIENTE=@codCliente"

        oSqlCommand2.Connection = GenericCommand.GenericConnection
        oSqlCommand2.CommandText = sSQL

        With oSqlCommand2.Parameters
            .AddWithValue("@cnpjcpf", sCNPJCPF)
            ' The CEP and house number go as NULL unless TestNumero accepts them.
            .AddWithValue("@nrocep", IIf(Auxiliares.Publicas.objAUX.TestNumero(sNumeroCEP), sNumeroCEP, DBNull.Value))
            .AddWithValue("@nomeLogradouro", ds_endTextBox.Text)
            .AddWithValue("@nroimovel", IIf(Auxiliares.Publicas.objAUX.TestNumero(nro_imovelTextBox.Text), nro_imovelTextBox.Text, DBNull.Value))
            .AddWithValue("@complemento", ds_complTextBox.Text)
            .AddWithValue("@bairro", ds_bairTextBox.Text)
            .AddWithValue("@municipio", ds_municTextBox.Text)
            .AddWithValue("@uf", If(sUF <> "", sUF, DBNull.Value))
            .AddWithValue("@inscEstadual", nr_doc2TextBox.Text)
            .AddWithValue("@codTipodocumento", TorneRia.Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value))
            .AddWithValue("@nroDocumento", nr_docTextBox.Text)
            .AddWithValue("@nroTel", nr_foneTextBox.Text)
            ' The birth date is converted with _oData.CToS only when TestData accepts the masked
            ' text; otherwise NULL is sent.
            If Auxiliares.Publicas.objAUX.TestData(dt_nscMaskedTextBox.Text) Then
                .AddWithValue("@dtaNasc", _oData.CToS(dt_nscMaskedTextBox.Text))
            Else
                .AddWithValue("@dtaNasc", DBNull.Value)
            End If
            .AddWithValue("@nroDDD", nr_DDDTextBox.Text)
            .AddWithValue("@nroFax", nr_faxTextBox.Text)
            .AddWithValue("@nroCel", nr_celTextBox.Text)

            If TorneRia.publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_SETOR").ToString = String.Empty Then
                .AddWithValue("@codSetor", TorneRia.Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value))
            End If

            If TorneRia.publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_GRUPO").ToString = String.Empty Then
                .AddWithValue("@codGrupo", TorneRia.Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value))
            End If

            .AddWithValue("@codCliente", codClienteString)

            ' The store code comes from drEmpresa and is NULL when no company row is loaded.
            If Not Auxiliares.Publicas.drEmpresa Is Nothing Then
                .AddWithValue("@CODLOJA", Auxiliares.Publicas.drEmpresa("COD_LOJA"))
            Else
                .AddWithValue("@CODLOJA", DBNull.Value)
            End If


            .AddWithValue("@CODUSER", Almevik.ProPublicas.sUser)
            If MilhagemCheckBox.Checked Then
                .AddWithValue("@MILHAGEM", "S")
            Else
                .AddWithValue("@MILHAGEM", "N")
            End If
            ' The sex item is compared upper-cased, so "Feminino" gives F and "Masculino" gives M.
            ' No selection or any other text gives NULL.
            If SexoComboBox.SelectedItem IsNot Nothing AndAlso SexoComboBox.SelectedItem.ToUpper = "FEMININO" Then
                .AddWithValue("@FLAGSEXO", "F")
            ElseIf SexoComboBox.SelectedItem IsNot Nothing AndAlso SexoComboBox.SelectedItem.ToUpper = "MASCULINO" Then
                .AddWithValue("@FLAGSEXO", "M")
            Else
                .AddWithValue("@FLAGSEXO", DBNull.Value)
            End If
            .AddWithValue("@CODEXTERNO", CartaoTextBox.Text.Trim)

            ' For non-blank combo text, RetString receives the text, the " - " separator and 1,
            ' and its result is trimmed. Blank text gives NULL.
            .AddWithValue("@FLAGINDIEDEST", If(ComboBoxFlagindIEDest.Text.Trim <> "", Auxiliares.Publicas.objSTR.RetString(ComboBoxFlagindIEDest.Text, " - ", 1).Trim, DBNull.Value))

        End With

        ' Every later step runs only when the main update reports success; on failure the cached
        ' row is left untouched.
        If _oADO.GenericExecSqlNonQuery(oSqlCommand2, True, False, True, True) Then
            '
            '   Grava Parametro de Milhagem, S para Liberar para Todo Mundo.
            '
            Try
                ' Mileage is copied to TB_COnsumidor_princ only when VerMilha returns "S" and the
                ' client type is clientePessoaFisica. Exceptions here are swallowed, so this step
                ' never changes the result.
                Dim sMilhagem As Char = VerMilha()
                If sMilhagem.ToString.ToUpper = "S" AndAlso TorneRia.publica.oCliDataRow("cod_tipo_cliente") = Auxiliares.Auxiliar.tipoClienteEnum.clientePessoaFisica Then
                    sSQL = "Update TB_COnsumidor_princ SET FLAG_MILHAGEM=@MILHAGEM Where COD_CLIENTE=@codCliente "
                    ' Parameters are cleared before the shared command is reused with new SQL, so
                    ' old names do not linger.
                    oSqlCommand2.Parameters.RemoveAll()
                    oSqlCommand2.CommandText = sSQL
                    With oSqlCommand2.Parameters
                        .AddWithValue("@MILHAGEM", VerMilha())
                        .AddWithValue("@codCliente", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                    End With

                    _oADO.GenericExecSqlNonQuery(oSqlCommand2, True, False, True, True)

                End If
            Catch ex As Exception
                ' Exception nao tratada. 
            End Try


            Try
                ' An existing NS_CONTATO means update. With no NS_CONTATO but both type and name
                ' filled, a new contact is inserted. With no NS_CONTATO and an empty name, any
                ' previous contact is deleted. Errors are rethrown, so the method throws even
                ' though TB_CLIENTE was already written.
                If TorneRia.publica.oCliDataRow("NS_CONTATO") IsNot DBNull.Value Then
                    sSQL = "Update TB_CONTATO SET NOME_CONTATO=@nomeContato, COD_TIPO_CONTATO=@codTipoContato Where COD_CLIENTE=@codCliente And NS_CONTATO=@nsContato"

                    oSqlCommand2.Parameters.RemoveAll()
                    oSqlCommand2.CommandText = sSQL

                    With oSqlCommand2.Parameters
                        .AddWithValue("@nomeContato", Trim(contatoTextBox.Text))
                        .AddWithValue("@codTipoContato", TorneRia.Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                        .AddWithValue("@nsContato", TorneRia.publica.oCliDataRow("NS_CONTATO"))
                    End With
                    _oADO.GenericExecSqlNonQuery(oSqlCommand2, True, False, True, True)
                ElseIf tpContComboBox.Text <> String.Empty AndAlso contatoTextBox.Text <> String.Empty Then
                    sSQL = "insert INTO TB_CONTATO (COD_CLIENTE, NOME_CONTATO, COD_TIPO_CONTATO, DSC_CONTATO, NS_CONTATO) Values (@codCliente, @nomeContato, @codTipoContato, @dscContato, @nsContato)"
                    oSqlCommand2.Parameters.RemoveAll()
                    oSqlCommand2.CommandText = sSQL
                    With oSqlCommand2.Parameters
                        .AddWithValue("@nomeContato", contatoTextBox.Text)
                        .AddWithValue("@codTipoContato", TorneRia.Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value))
                        .AddWithValue("@codCliente", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                        .AddWithValue("@dscContato", tpContComboBox.Text)
                        ' The new contact always gets sequence "1". After a successful insert, the
                        ' cached row is marked so the next save takes the update path.
                        .AddWithValue("@nsContato", "1")
                    End With
                    If _oADO.GenericExecSqlNonQuery(oSqlCommand2, True, False, True, True) Then
                        TorneRia.publica.oCliDataRow("NS_CONTATO") = "1"
                    End If
                ElseIf contatoTextBox.Text = "" OrElse contatoTextBox.Text = String.Empty Then
                    If TorneRia.publica.oCliDataRow("NOME_CONTATO") IsNot DBNull.Value Then

                        ' The delete matches on cod_cliente alone, so every contact row of the
                        ' client is removed.
                        sSQL = "Delete from tb_contato where cod_cliente = @codcliente"
                        oSqlCommand2.Parameters.RemoveAll()
                        oSqlCommand2.CommandText = sSQL
                        oSqlCommand2.Parameters.AddWithValue("@codCliente", TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                        _oADO.GenericExecSqlNonQuery(oSqlCommand2, True, False, True, True)
                    End If
                End If
            Catch ex As Exception

                Throw New Exception("UpdateRow" & Chr(13) & Chr(10) & ex.Message)
            End Try


            '
            '   Atualiza Dados gravados na tabela Cliente. Para alguns avisos que usam dodos da tabela.
            '
            With TorneRia.publica.oCliDataRow
                ' The shared row is refreshed so later warnings use the saved values without
                ' re-reading. Text is trimmed here, and the house number is stored through Val, so
                ' "12" becomes 12.
                .Item("CNPJ_CPF") = Trim(sCNPJCPF)
                .Item("NRO_CEP") = Trim(sNumeroCEP)
                .Item("NOME_LOGRADOURO") = Trim(ds_endTextBox.Text)
                .Item("NRO_IMOVEL") = IIf(Auxiliares.Publicas.objAUX.TestNumero(nro_imovelTextBox.Text), Val(Trim(nro_imovelTextBox.Text)), DBNull.Value)
                .Item("COMPLEMENTO") = Trim(ds_complTextBox.Text)
                .Item("BAIRRO") = Trim(ds_bairTextBox.Text)
                .Item("MUNICIPIO") = Trim(ds_municTextBox.Text)
                ' UF in the cached row comes from ufComboBox through GetCodTab, not from sUF.
                .Item("UF") = TorneRia.Diversos.GetCodTab(ufComboBox.SelectedItem, "UF", DBNull.Value)

                ' Group and sector are refreshed only under the same empty condition used to build
                ' the SQL.
                If TorneRia.publica.oCliDataRow("COD_GRUPO") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_GRUPO").ToString = String.Empty Then
                    .Item("COD_GRUPO") = TorneRia.Diversos.GetCodTab(grupoComboBox.SelectedItem, "GRUPO", DBNull.Value)
                End If

                .Item("INSC_ESTADUAL") = nr_doc2TextBox.Text
                .Item("COD_TIPO_DOCUMENTO") = TorneRia.Diversos.GetCodTab(tpDocComboBox.SelectedItem, "DOCUMENTO", DBNull.Value)
                .Item("NRO_DOCUMENTO") = Trim(nr_docTextBox.Text)

                If TorneRia.publica.oCliDataRow("COD_SETOR") Is DBNull.Value OrElse TorneRia.publica.oCliDataRow("COD_SETOR").ToString = String.Empty Then
                    .Item("COD_SETOR") = TorneRia.Diversos.GetCodTab(setorComboBox.SelectedItem, "SETOR", DBNull.Value)
                End If

                .Item("COD_TIPO_CONTATO") = TorneRia.Diversos.GetCodTab(tpContComboBox.SelectedItem, "CONTATO", DBNull.Value)
                .Item("NOME_CONTATO") = Trim(contatoTextBox.Text)

            End With


            Return True
        Else
            ' The message shown when the main update fails; False is returned with no further
            ' writes.
            MessageBox.Show(Me, "Problemas na Atualização de Cadastro", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

    End Function

End Class
