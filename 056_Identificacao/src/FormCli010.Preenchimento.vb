' Fills this form's fields from one DataRow, with the character argument choosing how the row is
' read: "C" as a client, "D" as a dependent and "E" as a further consumer whose name is appended
' to the dependent's. Limit, debit and balance figures come from the shared
' TorneRia.publica.oDadosCli object rather than from the row, so that object must be filled before
' the call. A "D" call may overwrite the client's address block, switch three combo boxes to
' owner-drawn modes and open a modal reward dialog. Every branch ends by passing the chosen
' background colour to AlterarCor, and any exception is shown in a message box.
Imports System.Math
Imports System.Object

Imports Apoio = TorneRia.Publicas
Imports TorneRia.Publicas
Imports Auxiliares.clsEnum

Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Color.Empty unless a branch assigns it, which happens for "C" and for "D" with a
    ''' dependent address; "E", "D" without one and any other character pass the empty colour to
    ''' AlterarCor.
    ''' </summary>
    Private Sub PreencheForm(ByVal objDataRow As DataRow, ByVal tipoChar As Char)
        Dim clrBackColor As New Color

        Try
            oPub.FuncaoString = "PreencheForm"

            ' Reset to Normal on every call so a previous "D" call with a dependent address does
            ' not leave the owner-drawn modes in place.
            ufComboBox.DrawMode = DrawMode.Normal
            grupoComboBox.DrawMode = DrawMode.Normal
            setorComboBox.DrawMode = DrawMode.Normal

            With objDataRow
                Select Case tipoChar
                    Case "C"c
                        clrBackColor = Color.White

                        ' LimpaForm runs only when a client was already loaded and the incoming
                        ' code differs; for example, "123" loaded and a row with "456" clears
                        ' first, while reloading "123" or loading into an empty form does not.
                        If Trim(codClienteString) <> String.Empty AndAlso codClienteString <> .Item("COD_CLIENTE").ToString() Then
                            LimpaForm()
                        End If

                        CartaoTextBox.Text = .Item("COD_EXTERNO").ToString().Trim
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

                        ' Dates pass through _oData.DToC only when present; a DBNull leaves the
                        ' label blank instead of converting it.
                        If (.Item("DTA_VENCIMENTO") IsNot DBNull.Value) Then
                            dt_vencLabel.Text = _oData.DToC(GetValueDBNull(.Item("DTA_VENCIMENTO"), ""))
                        Else
                            dt_vencLabel.Text = String.Empty
                        End If

                        ' A null or blank value shows "0" here and "0,00" in the two percentage
                        ' labels below; for example, DIAS_CARENCIA null gives "0" and 5 gives "5".
                        ' IIf evaluates both arguments, so GetValueDBNull is called for either
                        ' result.
                        nr_carencLabel.Text = IIf(GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString, "0")
                        pc_acrescLabel.Text = IIf(GetValueDBNull(.Item("JUROS_DIA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("JUROS_DIA"), "").ToString, "0,00")

                        empLimLabel.Text = TorneRia.publica.oDadosCli.cliLimite
                        empDebLabel.Text = TorneRia.publica.oDadosCli.cliDebito
                        empSldLabel.Text = TorneRia.publica.oDadosCli.cliSaldo

                        pc_pgtdpLabel.Text = IIf(GetValueDBNull(.Item("PERCT_FATURA"), "").ToString.Trim <> String.Empty, GetValueDBNull(.Item("PERCT_FATURA"), "").ToString, "0,00")
                        contatoTextBox.Text = GetValueDBNull(.Item("NOME_CONTATO"), "").ToString
                        nr_DDDTextBox.Text = GetValueDBNull(.Item("NRO_DDD"), "").ToString
                        nr_foneTextBox.Text = GetValueDBNull(.Item("NRO_FONE"), "").ToString
                        nr_doc2TextBox.Text = GetValueDBNull(.Item("INSC_ESTADUAL"), "").ToString
                        nr_docTextBox.Text = GetValueDBNull(.Item("NRO_DOCUMENTO"), "").ToString
                        tipo_cliLabel.Text = GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), "")
                        dt_incLabel.Text = GetValueDBNull(.Item("DTA_INCLUSAO"), "")

                        ' Replaces the raw value written to this label just above with the
                        ' formatted date, or with an empty string when the column is null.
                        If (.Item("DTA_INCLUSAO") IsNot DBNull.Value) Then
                            dt_incLabel.Text = _oData.DToC(GetValueDBNull(.Item("DTA_INCLUSAO"), ""))
                        Else
                            dt_incLabel.Text = String.Empty
                        End If

                        If (.Item("DTA_NASCIMENTO") IsNot DBNull.Value) Then
                            dt_nscMaskedTextBox.Text = _oData.DToC(GetValueDBNull(.Item("DTA_NASCIMENTO"), ""))
                        Else
                            dt_nscMaskedTextBox.Text = String.Empty
                        End If

                        tipo_cliLabel.Text = GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), "").ToString

                        ' Items.IndexOf matches by equality against the combo's items, so the
                        ' stored text must equal an item exactly; no match clears the selection.
                        If ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")) > -1 Then
                            Me.ufComboBox.SelectedItem = Me.ufComboBox.Items(Me.ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")))
                        Else
                            Me.ufComboBox.SelectedItem = Nothing
                        End If

                        ' A matched, non-empty group locks the combo; only a missing match
                        ' re-enables it, so a matched empty value leaves the enabled state as it
                        ' was.
                        If grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")) > -1 Then
                            Me.grupoComboBox.SelectedItem = Me.grupoComboBox.Items(Me.grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")))
                            If (.Item("DSC_GRUPO").ToString <> String.Empty) Then
                                grupoComboBox.Enabled = False
                            End If

                        Else
                            Me.grupoComboBox.SelectedItem = Nothing
                            Me.grupoComboBox.Enabled = True
                        End If

                        ' Same rule as the group combo: a matched, non-empty sector disables
                        ' editing, and no match clears and re-enables it.
                        If setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")) >= 0 Then
                            Me.setorComboBox.SelectedItem = Me.setorComboBox.Items(Me.setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")))
                            If (.Item("DSC_SETOR").ToString <> String.Empty) Then
                                setorComboBox.Enabled = False
                            End If
                        Else
                            Me.setorComboBox.SelectedItem = Nothing
                            Me.setorComboBox.Enabled = True
                        End If

                        ' The promotion labels are written only when a code exists; otherwise they
                        ' keep whatever text they already held.
                        If GetValueDBNull(.Item("COD_PROMOCAO"), "").ToString <> String.Empty Then
                            nr_tabLabel.Text = GetValueDBNull(.Item("COD_PROMOCAO"), "")
                            ds_prmLabel.Text = GetValueDBNull(.Item("DSC_PROMOCAO"), "")
                        End If

                        SexoComboBox.SelectedItem = VerSexo(objDataRow)

                        If tpDocComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")) > -1 Then
                            Me.tpDocComboBox.SelectedItem = Me.tpDocComboBox.Items(Me.tpDocComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")))
                        Else
                            Me.tpDocComboBox.SelectedItem = Nothing
                        End If

                        If tpContComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")) > -1 Then
                            Me.tpContComboBox.SelectedItem = Me.tpContComboBox.Items(Me.tpContComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")))
                        Else
                            Me.tpContComboBox.SelectedItem = Nothing
                        End If

                        ' When Desconto is empty nothing is written. Otherwise the discount is
                        ' shown with its limiter code, and a blank code shows "N".
                        If (.Item("Desconto").ToString() = String.Empty) AndAlso (.Item("Desconto").ToString() = String.Empty) Then
                        Else
                            pc_dscLabel.Text = GetValueDBNull(.Item("Desconto"), "")
                            id_dscLabel.Text = IIf(.Item("cod_limitador_desconto").ToString = String.Empty, "N", .Item("cod_limitador_desconto").ToString)
                        End If

                        ' This only ever checks the box; a null or non-"S" flag leaves the current
                        ' state untouched.
                        If (.Item("FLAG_MILHAGEM") IsNot DBNull.Value) Then
                            If (.Item("FLAG_MILHAGEM") = "S") Then
                                MilhagemCheckBox.Checked = True
                            End If
                        End If

                        ' The stored flag is used only when it is non-null and names a member of
                        ' enumindIEDest. Anything else selects NaoInformado.
                        If objDataRow("flag_indIEDest") IsNot DBNull.Value AndAlso IsEnumValue(Of Auxiliares.clsEnumeradores.enumindIEDest)(objDataRow("flag_indIEDest").ToString.Trim) <> -1 Then
                            ' The trimmed text is converted to its enumindIEDest member, and that
                            ' member is selected by value in the combo.
                            SetSelectedValue(Me.ComboBoxFlagindIEDest, ToEnumFromString(Of Auxiliares.clsEnumeradores.enumindIEDest)(objDataRow("flag_indIEDest").ToString.Trim))
                        Else
                            SetSelectedValue(Me.ComboBoxFlagindIEDest, Auxiliares.clsEnumeradores.enumindIEDest.NaoInformado)
                        End If


                    Case "D"c
                        ' Assigning the column to a String throws if it is DBNull, which ends in
                        ' the catch block before the dependent's name is shown.
                        Dim codDependenteString As String = .Item("COD_DEPENDENTE")
                        dependTextBox.Text = GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")
                        funDebLabel.Text = TorneRia.publica.oDadosCli.depDebito
                        funSldLabel.Text = TorneRia.publica.oDadosCli.depSaldo
                        ' With dependent addresses enabled, the dependent's own address, phone,
                        ' date and combos replace the client's and the background turns coral.
                        ' Combos without a match keep the client's selection, and a null
                        ' DTA_GENERICA keeps the previous date.
                        If _sEnderecoDependente = "S" Then
                            clrBackColor = Color.Coral
                            ' These are the only owner-drawn modes set in this method; the next
                            ' call resets them to Normal.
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
                            If (.Item("DTA_GENERICA") IsNot DBNull.Value) Then
                                dt_nscMaskedTextBox.Text = _oData.DToC(GetValueDBNull(.Item("DTA_GENERICA"), ""))
                            End If

                            If ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")) > -1 Then
                                Me.ufComboBox.SelectedItem = Me.ufComboBox.Items(Me.ufComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_UF"), "")))
                            End If

                            If grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")) > -1 Then
                                Me.grupoComboBox.SelectedItem = Me.grupoComboBox.Items(Me.grupoComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_GRUPO"), "")))
                                If (.Item("DSC_GRUPO").ToString <> String.Empty) Then
                                    grupoComboBox.Enabled = False
                                End If
                            End If

                            If setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")) > -1 Then
                                Me.setorComboBox.SelectedItem = Me.setorComboBox.Items(Me.setorComboBox.Items.IndexOf(GetValueDBNull(.Item("DSC_SETOR"), "")))
                                If (.Item("DSC_SETOR").ToString <> String.Empty) Then
                                    setorComboBox.Enabled = False
                                End If
                            End If

                            SexoComboBox.SelectedItem = VerSexo(objDataRow)

                        End If

                        ' The reward dialog opens only when both shared client and dependent rows
                        ' exist, the cMilhas setting is "S", both rows carry flag_milhagem "S" and
                        ' _bFidelidade is false.
                        If Not TorneRia.publica.oCliDataRow Is Nothing Then
                            If Not TorneRia.publica.oDepDataRow Is Nothing Then
                                If cMilhas.ToString.ToUpper = "S" Then
                                    If TorneRia.publica.oCliDataRow("flag_milhagem").ToString = "S" Then
                                        If TorneRia.publica.oDepDataRow("flag_milhagem").ToString = "S" Then
                                            If Not _bFidelidade Then
                                                ' The previous dialog instance is disposed and a new
                                                ' FormPremio is built, so every opening starts from
                                                ' fresh fields.
                                                _frmMilhas.Dispose()
                                                _frmMilhas = New FormPremio
                                                _frmMilhas._sCodCliente = TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString
                                                _frmMilhas._sNomeCliente = TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString
                                                _frmMilhas._sCodConsumidor = .Item("COD_CONSUMIDOR")
                                                _frmMilhas._sNomeConsumidor = .Item("NOME_CONSUMIDOR")
                                                _frmMilhas._sUsuario = Almevik.ProPublicas.sUser
                                                ' ShowDialog is modal, so AlterarCor and the rest of
                                                ' this method run only after the user closes the
                                                ' reward dialog.
                                                _frmMilhas.ShowDialog(Me)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Case "E"c
                        ' Appends rather than replaces, so the name chains onto what an earlier
                        ' "D" call wrote; for example, "Ana" followed by "Bia" gives "Ana\ Bia".
                        ' In Visual Basic the backslash is a literal character.
                        dependTextBox.Text &= "\ " & GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")
                        Dim codDependenteString As String = .Item("COD_DEPENDENTE")
                        ' The debit and balance labels are overwritten with the depdep figures,
                        ' replacing those shown for the dependent.
                        funDebLabel.Text = TorneRia.publica.oDadosCli.depdepDebito
                        funSldLabel.Text = TorneRia.publica.oDadosCli.depdepSaldo
                End Select

                ' Runs after every branch, including an unrecognised character, which reaches it
                ' with the default empty colour.
                AlterarCor(clrBackColor)
            End With

        Catch ex As Exception
            ' Fields filled before the failure stay on the form, so an error can leave it partly
            ' loaded.
            MessageBox.Show(Me, ex.Message, "Erro PreencheForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
