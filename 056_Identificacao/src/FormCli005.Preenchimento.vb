' Fills the customer identification form from one DataRow, with tipoChar choosing the layout: "C"
' loads the customer, "D" a dependent and "E" a further dependent level appended to the dependent
' name. Debit, balance and limit figures come from publica.oDadosCli rather than the row, so that
' object must be loaded before the call. Combo boxes are matched by item text, and some are locked
' once a value is set. When a dependent has its own address, that branch also overwrites the
' address fields, and it may open a FormPremio dialog. Every path ends in AlterarCor with the
' colour the chosen branch set.
Imports Conexao.ConectaBanco
Imports Auxiliares
Imports TorneRia
Imports TorneRia.Publicas
Imports TorneRia.publica

Imports Almevik
Imports Almevik.ProConstantes
Imports Almevik.ProPublicas
Imports Almevik.ProProcedimentos

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    'Classes

    Private Sub PreencheForm(ByVal objDataRow As DataRow, ByVal tipoChar As Char)

        ' Starts as the default Color value; only the "C" case and the dependent-address branch of
        ' "D" assign a colour, so every other path passes this default to AlterarCor.
        Dim oFontCor As Color = Nothing

        Try

            oPub.FuncaoString = "PreencheForm"

            Dim sCNPJ_DEPENDENCIA As New String(String.Empty)
            Dim sNOME_DEPENDENCIA As New String(String.Empty)

            ' Resets owner drawing on every call, so an owner-drawn state left by an earlier
            ' dependent-with-address fill does not carry into a customer or second-level fill.
            ufComboBox.DrawMode = DrawMode.Normal
            grupoComboBox.DrawMode = DrawMode.Normal
            setorComboBox.DrawMode = DrawMode.Normal

            ' Each .Item lookup by column name throws if the row lacks that column; the Catch
            ' below then reports it.
            With objDataRow
                Select Case tipoChar           ' Forms

                    Case "C"c                   ' Cliente

                        oFontCor = Color.White

                        ' Clears the form only when a different customer was loaded before. On the
                        ' first load, or when the same code is reloaded, fields that are written
                        ' only on a condition further down (promotion, discount, mileage checkbox)
                        ' keep their earlier values.
                        If Trim(codClienteString) <> String.Empty Then
                            If codClienteString <> .Item("COD_CLIENTE").ToString() Then
                                LimpaForm()
                            End If
                        End If

                        CartaoTextBox.Text = .Item("COD_EXTERNO").ToString.Trim

                        ' Updated only after the comparison above, so the next call compares
                        ' against this customer.
                        codClienteString = .Item("COD_CLIENTE").ToString()

                        clienteTextBox.Text = GetValueDBNull(.Item("NOME_FANTASIA"), "")

                        nr_cfcpfTextBox.Text = GetValueDBNull(.Item("CNPJ_CPF"), "").ToString

                        nr_cepTextBox.Text = GetValueDBNull(.Item("NRO_CEP"), "").ToString
                        nr_faxTextBox.Text = GetValueDBNull(.Item("NRO_FAX"), "").ToString
                        nr_celTextBox.Text = GetValueDBNull(.Item("NRO_CELULAR"), "").ToString
                        ds_endTextBox.Text = GetValueDBNull(.Item("NOME_LOGRADOURO"), "").ToString
                        nro_imovelTextBox.Text = GetValueDBNull(.Item("NRO_IMOVEL"), "").ToString
                        ds_complTextBox.Text = GetValueDBNull(.Item("COMPLEMENTO"), "").ToString
                        ds_bairTextBox.Text = GetValueDBNull(.Item("BAIRRO"), "").ToString
                        ds_municTextBox.Text = GetValueDBNull(.Item("MUNICIPIO"), "").ToString


                        ' The DBNull check comes before CDate. A null date would reach CDate as an
                        ' empty string, so the guard sends it to the empty-label path instead.
                        If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
                            dt_vencLabel.Text = _oData.DToC(CDate(GetValueDBNull(.Item("DTA_VENCIMENTO"), "")))
                        Else
                            dt_vencLabel.Text = String.Empty
                        End If


                        ' IIf evaluates both branches, so the column is read in either case. A
                        ' blank or whitespace value shows "0" here, and "0,00" for JUROS_DIA and
                        ' PERCT_FATURA.
                        nr_carencLabel.Text = IIf(GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString, "0")

                        pc_acrescLabel.Text = IIf(GetValueDBNull(.Item("JUROS_DIA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("JUROS_DIA"), "").ToString, "0,00")

                        empLimLabel.Text = publica.oDadosCli.cliLimite
                        empDebLabel.Text = publica.oDadosCli.cliDebito
                        empSldLabel.Text = publica.oDadosCli.cliSaldo
                        pc_pgtdpLabel.Text = IIf(GetValueDBNull(.Item("PERCT_FATURA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("PERCT_FATURA"), "").ToString, "0,00")
                        contatoTextBox.Text = GetValueDBNull(.Item("NOME_CONTATO"), "").ToString

                        nr_DDDTextBox.Text = GetValueDBNull(.Item("NRO_DDD"), "").ToString

                        nr_foneTextBox.Text = GetValueDBNull(.Item("NRO_FONE"), "").ToString

                        nr_doc2TextBox.Text = GetValueDBNull(.Item("INSC_ESTADUAL"), "").ToString

                        nr_docTextBox.Text = GetValueDBNull(.Item("NRO_DOCUMENTO"), "").ToString
                        tipo_cliLabel.Text = GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), "")

                        ' This raw value is replaced by the formatted date or an empty string in
                        ' the block just below.
                        dt_incLabel.Text = GetValueDBNull(.Item("DTA_INCLUSAO"), "")

                        If .Item("DTA_INCLUSAO") IsNot DBNull.Value Then
                            Me.dt_incLabel.Text = _oData.DToC(CDate(GetValueDBNull(.Item("DTA_INCLUSAO"), "")))
                        Else
                            Me.dt_incLabel.Text = String.Empty
                        End If

                        If Not .Item("DTA_NASCIMENTO") Is DBNull.Value Then
                            dt_nscMaskedTextBox.Text = _oData.DToC(CDate(GetValueDBNull(.Item("DTA_NASCIMENTO"), "")))
                        Else
                            dt_nscMaskedTextBox.Text = String.Empty
                        End If

                        Me.tipo_cliLabel.Text = GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), "").ToString

                        ' Selection by text: IndexOf returns -1 when no item equals the value, and
                        ' the selection is then cleared. For example, "SP" at item 3 selects item
                        ' 3, while a null DSC_UF becomes "" and normally clears the selection.
                        If ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")) > -1 Then
                            ufComboBox.SelectedItem = ufComboBox.Items(ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")))
                        Else
                            ufComboBox.SelectedItem = Nothing
                        End If

                        ' A matched, non-empty group locks the combo. No match unlocks it. A match
                        ' on an empty item leaves Enabled as it was.
                        If grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")) > -1 Then
                            grupoComboBox.SelectedItem = grupoComboBox.Items(grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")))
                            If .Item("DSC_GRUPO").ToString <> String.Empty Then
                                grupoComboBox.Enabled = False
                            End If
                        Else
                            grupoComboBox.SelectedItem = Nothing
                            grupoComboBox.Enabled = True
                        End If

                        ' The >= 0 test is equivalent to the > -1 tests used for the other combos.
                        If setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")) >= 0 Then
                            setorComboBox.SelectedItem = setorComboBox.Items(setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")))
                            If .Item("DSC_SETOR").ToString <> String.Empty Then
                                setorComboBox.Enabled = False
                            End If
                        Else
                            setorComboBox.SelectedItem = Nothing
                            setorComboBox.Enabled = True
                        End If

                        ' Promotion labels are written only when a code exists; otherwise they
                        ' keep whatever text LimpaForm or an earlier load left.
                        If GetValueDBNull(.Item("COD_PROMOCAO"), "").ToString <> String.Empty Then
                            nr_tabLabel.Text = GetValueDBNull(.Item("COD_PROMOCAO"), "")
                            ds_prmLabel.Text = GetValueDBNull(.Item("DSC_PROMOCAO"), "")
                        End If

                        SexoComboBox.SelectedItem = VerSexo(objDataRow)

                        If tpDocComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")) > -1 Then
                            tpDocComboBox.SelectedItem = tpDocComboBox.Items(tpDocComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")))
                        Else
                            tpDocComboBox.SelectedItem = Nothing
                        End If

                        If tpContComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")) > -1 Then
                            tpContComboBox.SelectedItem = tpContComboBox.Items(tpContComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")))
                        Else
                            tpContComboBox.SelectedItem = Nothing
                        End If

                        ' A DBNull Desconto converts to an empty string, so a null discount skips
                        ' both labels. An empty limiter code is shown as "N".
                        If .Item("Desconto").ToString <> String.Empty AndAlso .Item("Desconto").ToString <> "" Then
                            pc_dscLabel.Text = GetValueDBNull(.Item("Desconto"), "")

                            id_dscLabel.Text = IIf(.Item("cod_limitador_desconto").ToString = String.Empty, "N", .Item("cod_limitador_desconto").ToString)
                        End If

                        ' AndAlso keeps the "S" comparison away from DBNull. The checkbox is only
                        ' ever set to checked here, never cleared.
                        If Not .Item("FLAG_MILHAGEM") Is DBNull.Value AndAlso .Item("FLAG_MILHAGEM") = "S" Then
                            MilhagemCheckBox.Checked = True
                        End If

                    Case "D"c                   ' Dependente

                        Dim sCOD_DEPENDENTE As String
                        sCOD_DEPENDENTE = .Item("COD_DEPENDENTE")
                        dependTextBox.Text = GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")

                        ' Dependent debit and balance come from publica.oDadosCli, so they reflect
                        ' whatever dependent that object last loaded.
                        funDebLabel.Text = publica.oDadosCli.depDebito
                        funSldLabel.Text = publica.oDadosCli.depSaldo

                        ' With _sEnderecoDependente = "S", the dependent's own address replaces
                        ' the customer's in the shared fields and the Coral colour is used. Unlike
                        ' the "C" case, an unmatched combo keeps its previous selection and a null
                        ' DTA_GENERICA leaves the birth date untouched.
                        If _sEnderecoDependente = "S" Then

                            oFontCor = Color.Coral

                            ufComboBox.DrawMode = DrawMode.OwnerDrawVariable
                            grupoComboBox.DrawMode = DrawMode.OwnerDrawFixed
                            setorComboBox.DrawMode = DrawMode.OwnerDrawVariable

                            nr_cfcpfTextBox.Text = GetValueDBNull(.Item("CPF"), "").ToString
                            nr_cepTextBox.Text = GetValueDBNull(.Item("NRO_CEP"), "").ToString
                            ds_endTextBox.Text = GetValueDBNull(.Item("NOME_LOGRADOURO"), "").ToString
                            nro_imovelTextBox.Text = GetValueDBNull(.Item("NRO_IMOVEL"), "").ToString
                            ds_complTextBox.Text = GetValueDBNull(.Item("COMPL_LOGR"), "").ToString
                            ds_bairTextBox.Text = GetValueDBNull(.Item("BAIRRO"), "").ToString
                            ds_municTextBox.Text = GetValueDBNull(.Item("MUNICIPIO"), "").ToString
                            nr_foneTextBox.Text = GetValueDBNull(.Item("NRO_FONE"), "").ToString

                            If Not .Item("DTA_GENERICA") Is DBNull.Value Then
                                dt_nscMaskedTextBox.Text = _oData.DToC(CDate(GetValueDBNull(.Item("DTA_GENERICA"), "")))
                            End If

                            If ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")) > -1 Then
                                ufComboBox.SelectedItem = ufComboBox.Items(ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")))
                            End If

                            If grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")) > -1 Then
                                grupoComboBox.SelectedItem = grupoComboBox.Items(grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")))
                                If .Item("DSC_GRUPO").ToString <> String.Empty Then
                                    grupoComboBox.Enabled = False
                                End If
                            End If

                            If setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")) > -1 Then
                                setorComboBox.SelectedItem = setorComboBox.Items(setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")))
                                If .Item("DSC_SETOR").ToString <> String.Empty Then
                                    setorComboBox.Enabled = False
                                End If
                            End If

                            SexoComboBox.SelectedItem = VerSexo(objDataRow)
                        End If

                        ' The prize dialog opens only when all of these hold: both global customer
                        ' and dependent rows exist, cMilhas is "S" in any case, both flag_milhagem
                        ' columns are "S", and _bFidelidade is False.
                        If publica.oCliDataRow IsNot Nothing AndAlso publica.oDepDataRow IsNot Nothing _
                            AndAlso cMilhas.ToString.ToUpper = "S" _
                            AndAlso publica.oCliDataRow.Item("flag_milhagem").ToString = "S" _
                            AndAlso publica.oDepDataRow.Item("flag_milhagem").ToString = "S" AndAlso _bFidelidade = False Then

                            ' The previous FormPremio is disposed and a fresh one is built for
                            ' each qualifying fill, so _frmMilhas is expected to already hold a
                            ' form at this point.
                            _frmMilhas.Dispose()
                            _frmMilhas = New FormPremio

                            _frmMilhas._sCodCliente = publica.oCliDataRow.Item("COD_CLIENTE").ToString
                            _frmMilhas._sNomeCliente = publica.oCliDataRow.Item("NOME_FANTASIA").ToString
                            ' Customer code and name come from publica.oCliDataRow, while the
                            ' consumer code and name come from the row passed in.
                            _frmMilhas._sCodConsumidor = objDataRow.Item("COD_CONSUMIDOR")
                            _frmMilhas._sNomeConsumidor = objDataRow.Item("NOME_CONSUMIDOR")
                            _frmMilhas._sUsuario = ProPublicas.sUser
                            ' ShowDialog is modal, so AlterarCor runs only after the user closes
                            ' the prize form.
                            _frmMilhas.ShowDialog(Me)

                        End If

                    Case "E"c

                        ' Appends to the name already shown rather than replacing it, so this case
                        ' expects a "D" fill first. For example, "ANA" becomes "ANA\ JOAO".
                        ' Calling "E" again appends another segment.
                        dependTextBox.Text &= "\ " & GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")

                        Dim sCodDependente As String

                        sCodDependente = .Item("COD_DEPENDENTE")

                        ' Second-level figures come from separate oDadosCli members and overwrite
                        ' the first dependent's debit and balance labels.
                        funDebLabel.Text = publica.oDadosCli.depdepDebito
                        funSldLabel.Text = publica.oDadosCli.depdepSaldo

                End Select
                ' Runs after every case, including an unrecognised tipoChar, which reaches here
                ' with the default colour.
                AlterarCor(oFontCor)

            End With

        Catch excErr As Exception
            ' The error is reported and the sub returns. Controls filled before the failure keep
            ' their new values, and AlterarCor is skipped.
            MessageBox.Show(Me, excErr.Message, "Erro PreencheForm", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
