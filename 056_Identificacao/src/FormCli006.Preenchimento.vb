' Fills the FormCli006 screen from a database row, picking the controls to set by a type
' character: "C" loads a client's full record, "D" a dependent and "E" a further dependent
' appended after it. Row values pass through Publicas.GetValueDBNull with empty-string defaults,
' while debit, limit and balance figures come from publica.oDadosCli instead of the row. The field
' codClienteString persists between calls, so loading a different client first clears the form.
' Errors are shown in a message box instead of being raised, and the file also holds the close
' routine and a helper that picks a combo box's default entry.
Imports Auxiliares.Conexao

Imports Auxiliares.Data
Imports Auxiliares.Texto
Imports TorneRia
Imports Auxiliares

Partial Public Class FormCli006
	Inherits System.Windows.Forms.Form

#Region " Declarações "

#End Region

#Region " Funções Internas "

	''' <summary>
	''' Any tipoChar other than "C", "D" or "E" matches no case, so the call leaves the form
	''' untouched.
	''' </summary>
	Private Sub PreencheForm(ByVal objDataRow As DataRow, ByVal tipoChar As Char)

		Try
			oPub.FuncaoString = "PreencheForm"

			Dim codCliente As String = New String(String.Empty)
			Dim codDependente As String = New String(String.Empty)

			With objDataRow

				Select Case tipoChar
					Case "C"

						' The form is cleared only when a non-blank client code is replaced by a
						' different one; a first load or a reload of the same client keeps what is
						' on screen.
						If Trim(codClienteString) <> String.Empty Then
							If codClienteString <> .Item("COD_CLIENTE").ToString() Then
								LimpaForm()
							End If
						End If

						codClienteString = .Item("COD_CLIENTE").ToString()
						clienteTextBox.Text = codClienteString & " - " & Publicas.GetValueDBNull(.Item("NOME_FANTASIA"), "")

						nr_cfcpfTextBox.Text = Publicas.GetValueDBNull(.Item("CNPJ_CPF"), "").ToString()
						nr_cepTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_CEP"), "").ToString()
						nr_faxTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_FAX"), "").ToString()
						nr_celTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_CELULAR"), "").ToString()
						ds_endTextBox.Text = Publicas.GetValueDBNull(.Item("NOME_LOGRADOURO"), "").ToString()
						nro_imovelTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_IMOVEL"), "").ToString()
						ds_complTextBox.Text = Publicas.GetValueDBNull(.Item("COMPLEMENTO"), "").ToString()
						ds_bairTextBox.Text = Publicas.GetValueDBNull(.Item("BAIRRO"), "").ToString()
						ds_municTextBox.Text = Publicas.GetValueDBNull(.Item("MUNICIPIO"), "").ToString()

						' Each date column is checked for DBNull before CDate, because converting
						' the "" default would throw; non-null dates are formatted by _oData.DToC.
						If .Item("DTA_VENCIMENTO") IsNot DBNull.Value Then
							dt_vencLabel.Text = _oData.DToC(CDate(Publicas.GetValueDBNull(.Item("DTA_VENCIMENTO"), "")))
						Else
							dt_vencLabel.Text = String.Empty
						End If

						' Blank or null numbers show "0" or "0,00", written with a comma as the
						' decimal separator.
						nr_carencLabel.Text = IIf(Publicas.GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString().Trim() <> String.Empty, Publicas.GetValueDBNull(.Item("DIAS_CARENCIA"), "").ToString(), "0")
						pc_acrescLabel.Text = IIf(Publicas.GetValueDBNull(.Item("JUROS_DIA"), "").ToString().Trim() <> String.Empty, Publicas.GetValueDBNull(.Item("JUROS_DIA"), "").ToString(), "0,00")
						' These three labels take the client totals held in publica.oDadosCli, not
						' columns of the row.
						empLimLabel.Text = publica.oDadosCli.cliLimite
						empDebLabel.Text = publica.oDadosCli.cliDebito
						empSldLabel.Text = publica.oDadosCli.cliSaldo

						pc_pgtdpLabel.Text = IIf(Publicas.GetValueDBNull(.Item("PERCT_FATURA"), "").ToString().Trim() <> String.Empty, Publicas.GetValueDBNull(.Item("PERCT_FATURA"), "").ToString(), "0,00")
						contatoTextBox.Text = Publicas.GetValueDBNull(.Item("NOME_CONTATO"), "").ToString()
						nr_DDDTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_DDD"), "").ToString()
						nr_foneTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_FONE"), "").ToString()

						nr_doc2TextBox.Text = Publicas.GetValueDBNull(.Item("INSC_ESTADUAL"), "").ToString()
						nr_docTextBox.Text = Publicas.GetValueDBNull(.Item("NRO_DOCUMENTO"), "").ToString()
						tipo_cliLabel.Text = CStr(Publicas.GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), ""))

						dt_incLabel.Text = CStr(Publicas.GetValueDBNull(.Item("DTA_INCLUSAO"), ""))

						If .Item("DTA_INCLUSAO") IsNot DBNull.Value Then
							dt_incLabel.Text = _oData.DToC(CDate(Publicas.GetValueDBNull(.Item("DTA_INCLUSAO"), "")))
						Else
							dt_incLabel.Text = String.Empty
						End If

						If .Item("DTA_NASCIMENTO") IsNot DBNull.Value Then
							dt_nscMaskedTextBox.Text = _oData.DToC(CDate(Publicas.GetValueDBNull(.Item("DTA_NASCIMENTO"), "")))
						Else
							dt_nscMaskedTextBox.Text = String.Empty
						End If

						tipo_cliLabel.Text = Publicas.GetValueDBNull(.Item("DSC_TIPO_CLIENTE"), "").ToString()

						' Combo boxes select only an item equal to the column text; for example, a
						' UF of "SP" is selected only if "SP" is in the list, and otherwise the
						' selection is cleared.
						If ufComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_UF"), "")) > -1 Then
							ufComboBox.SelectedItem = ufComboBox.Items(ufComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_UF"), "")))
						Else
							ufComboBox.SelectedItem = Nothing
						End If

						' A matched, non-empty group locks the combo so it can't be changed; an
						' unmatched value re-enables it, and a match on an empty group leaves
						' Enabled as it was.
						If grupoComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_GRUPO"), "")) > -1 Then
							grupoComboBox.SelectedItem = grupoComboBox.Items(grupoComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_GRUPO"), "")))
							If .Item("DSC_GRUPO").ToString() <> String.Empty Then
								grupoComboBox.Enabled = False
							End If
						Else
							grupoComboBox.SelectedItem = Nothing
							grupoComboBox.Enabled = True
						End If

						If setorComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_SETOR"), "")) > -1 Then
							setorComboBox.SelectedItem = setorComboBox.Items(setorComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_SETOR"), "")))
							If .Item("DSC_SETOR").ToString() <> String.Empty Then
								setorComboBox.Enabled = False
							End If
						Else
							setorComboBox.SelectedItem = Nothing
							setorComboBox.Enabled = True
						End If

						' The promotion labels are written only when a code exists, so without one
						' they keep their earlier text.
						If Publicas.GetValueDBNull(.Item("COD_PROMOCAO"), "").ToString() <> String.Empty Then
							nr_tabLabel.Text = CStr(Publicas.GetValueDBNull(.Item("COD_PROMOCAO"), ""))
							ds_prmLabel.Text = CStr(Publicas.GetValueDBNull(.Item("DSC_PROMOCAO"), ""))
						End If

						' Only "F" or "M" (any case) changes the selection; any other value leaves
						' the previous choice.
						If Publicas.GetValueDBNull(.Item("FLAG_SEXO"), "").ToString().ToUpper() = "F" Then
							SexoComboBox.SelectedItem = "FEMININO"
						ElseIf Publicas.GetValueDBNull(.Item("FLAG_SEXO"), "").ToString().ToUpper() = "M" Then
							SexoComboBox.SelectedItem = "MASCULINO"
						End If

						If tpDocComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")) > -1 Then
							tpDocComboBox.SelectedItem = tpDocComboBox.Items(tpDocComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_TIPO_DOCUMENTO"), "")))
						Else
							tpDocComboBox.SelectedItem = Nothing
						End If

						If tpContComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")) > -1 Then
							tpContComboBox.SelectedItem = tpContComboBox.Items(tpContComboBox.Items.IndexOf(Publicas.GetValueDBNull(.Item("DSC_TIPO_CONTATO"), "")))
						Else
							tpContComboBox.SelectedItem = Nothing
						End If

						' The limiter label falls back to "N" when cod_limitador_desconto is
						' empty.
						If .Item("Desconto").ToString() <> String.Empty AndAlso .Item("Desconto").ToString() <> "" Then
							pc_dscLabel.Text = Publicas.GetValueDBNull(.Item("Desconto"), "")
							id_dscLabel.Text = IIf(.Item("cod_limitador_desconto").ToString() = String.Empty, "N", .Item("cod_limitador_desconto").ToString())
						End If

						' The mileage box is only ever checked here, never unchecked.
						If .Item("FLAG_MILHAGEM") IsNot DBNull.Value AndAlso .Item("FLAG_MILHAGEM") = "S" Then
							MilhagemCheckBox.Checked = True
						End If

					Case "D"

						' For a dependent, the dependent's debit and balance replace the function
						' labels.
						codDependente = .Item("COD_DEPENDENTE")
						dependTextBox.Text = .Item("COD_DEPENDENTE") & " - " & Publicas.GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")
						funDebLabel.Text = publica.oDadosCli.depDebito
						funSldLabel.Text = publica.oDadosCli.depSaldo

						' When the dependent has mileage, the previous prize form is disposed and
						' a new one opens modally with the client from publica.oCliDataRow and the
						' consumer from this row, blocking until it closes.
						If .Item("FLAG_MILHAGEM").ToString() = "S" Then
							_frmMilhas.Dispose()
							_frmMilhas = New FormPremio
							_frmMilhas._sCodCliente = publica.oCliDataRow("COD_CLIENTE").ToString()
							_frmMilhas._sNomeCliente = publica.oCliDataRow("NOME_FANTASIA").ToString()
							_frmMilhas._sCodConsumidor = .Item("COD_CONSUMIDOR")
							_frmMilhas._sNomeConsumidor = .Item("NOME_CONSUMIDOR")
							_frmMilhas._sUsuario = Almevik.ProPublicas.sUser
							_frmMilhas.ShowDialog(Me)
						End If

					Case "E"

						' This appends to whatever dependTextBox already holds, so it builds on an
						' earlier "D" fill.
						dependTextBox.Text &= "\ " & .Item("COD_DEPENDENTE") & " - " & Publicas.GetValueDBNull(.Item("NOME_CONSUMIDOR"), "")

						codDependente = .Item("COD_DEPENDENTE")
						funDebLabel.Text = publica.oDadosCli.depdepDebito
						funSldLabel.Text = publica.oDadosCli.depdepSaldo

				End Select
			End With
		Catch ex As Exception
			' Controls set before the failing column keep their new values.
			MessageBox.Show(Me, ex.Message, "Erro PreencheForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	Private Sub Sair()

		Try
			Me.Close()
		Catch ex As Exception
			MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' A positive index is selected directly and one out of range throws; with zero, the last item
	''' is selected only when an empty-string item exists, so items {"A","B",""} give index 2, and a
	''' negative index does nothing.
	''' </summary>
	Public Sub setComboDefault(objComboBox As ComboBox, Optional defaultNumberInteger As Integer = 0)

		Try

			If objComboBox.Items.Count > 0 AndAlso defaultNumberInteger > 0 Then
				objComboBox.SelectedIndex = defaultNumberInteger
			ElseIf objComboBox.Items.Count > 0 AndAlso defaultNumberInteger = 0 AndAlso objComboBox.Items.IndexOf("") >= 0 Then
				objComboBox.SelectedIndex = objComboBox.Items.Count - 1
			End If

		Catch ex As Exception
			' The error is raised again with the routine's name on the first line of the message.
			Throw New Exception("setComboDefault" & vbNewLine & ex.Message)
		End Try

	End Sub

#End Region

End Class
