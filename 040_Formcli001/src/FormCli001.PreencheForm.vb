' Loads a client record into the registration form, clears the form, and picks the first record to
' show. PreencheForm first calls LimpaForm and Carregafillcombo, then copies each column of the
' given DataRow into its control, turning nulls into blanks or defaults. It then sets which
' buttons and fields are enabled from the loaded status, type and flags. Some values come from the
' shared drpesquisar row rather than the row passed in. Primeiro asks oFuncao.Conferencia to fill
' drpesquisar, then either shows that row or falls back to the F4 button handler.
Imports Almevik
Imports TorneRia
Imports Auxiliares
Imports System.Windows.Forms
Imports FormTab001
Imports Conexao.SQL
Imports Auxiliares.clsEnumeradores


Partial Public Class FormCli001
    Inherits Form

    ''' <summary>
    ''' Declared WithEvents so that handler methods with Handles clauses can bind to these controls;
    ''' LimpaForm and PreencheForm read and write them like the other controls.
    ''' </summary>
    Public WithEvents TipoContatoComboBox As ComboBox

    Public WithEvents TipoDocumentoComboBox As ComboBox

    Public WithEvents TransportadorTextBox As TextBox

    Public WithEvents FoneTextBox As TextBox

    Public WithEvents SuframaTextBox As TextBox

    Public WithEvents ComboBoxRisco As ComboBox

    Public WithEvents ComboBoxCondicao As ComboBox

    Public WithEvents InscricaoTextBox As TextBox

    Public WithEvents ComboBoxFlagindIEDest As ComboBox

    ''' <summary>
    ''' Resets every field to the state of a new client: text boxes blank, money fields "0,00" in
    ''' comma-decimal format, invoice share "100,00", check boxes off, and the condition and risk
    ''' combos with nothing selected. Any error is shown in a message box rather than raised.
    ''' </summary>
    Sub LimpaForm()
        Dim sL As String = String.Empty

        Try
            ' sL is passed along with the "Cadastro"/"Carencia" keys, and its value after this
            ' call supplies the default grace days set below.
            Call ConfiguracaoF10(Me, "Cadastro", "Carencia", sL)

            BairroTextBox.Text = String.Empty
            BloqueadoCheckBox.Checked = False
            CelularTextBox.Text = String.Empty
            CepTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            ClienteTextBox.Text = String.Empty
            CnpjCpfTextBox.Text = String.Empty
            CodigoTextBox.Text = String.Empty
            ComissaodeEntregaMaskedTextBox.Text = "0,00"
            ComissaodevendaMaskedTextBox.Text = "0,00"
            ComplementoTextBox.Text = String.Empty
            ContatoTextBox.Text = String.Empty

            DataMaskedTextBox.Text = String.Empty
            DDDTextBox.Text = String.Empty
            DebitonoCupomCheckBox.Checked = False
            MilhagemCheckBox.Checked = False
            DescontoMaskedTextBox.Text = "0,00"
            DiasBackupTextBox.Text = String.Empty

            ' The default is used only when it is non-blank and TestNumero accepts it; a blank or
            ' non-numeric value leaves the grace days empty.
            If Trim(sL) <> String.Empty Then
                If Auxiliares.Publicas.objAUX.TestNumero(sL) = True Then
                    DiasdeCarenciaTextBox.Text = sL
                Else
                    DiasdeCarenciaTextBox.Text = String.Empty
                End If
            Else
                DiasdeCarenciaTextBox.Text = String.Empty
            End If

            DocumentoTextBox.Text = String.Empty
            EncargosMaskedTextBox.Text = "0,00"
            EnderecoTextBox.Text = String.Empty
            FaturaMaskedTextBox.Text = "100,00"
            FaxTextBox.Text = String.Empty
            FoneTextBox.Text = String.Empty
            InscricaoTextBox.Text = String.Empty
            JurosdiaMaskedTextBox.Text = "0,00"
            LimiteCreditoCheckBox.Checked = False
            LimiteMaskedTextBox.Text = "0,00"
            NumeroTextBox.Text = String.Empty
            PromocaoTextBox.Text = String.Empty
            ResponsavelTextBox.Text = String.Empty
            TicketSimplificadoCheckBox.Checked = False
            VencimentoMaskedTextBox.Text = String.Empty
            ValorCorrigidoCheckBox.Checked = False
            AtivoLabel.Text = String.Empty
            OnLineTextBox.Text = String.Empty
            AlteracaoLabel.Text = String.Empty
            TransportadorTextBox.Text = String.Empty
            SuframaTextBox.Text = String.Empty
            ' An index of -1 clears the selection and leaves the combo showing no item.
            ComboBoxCondicao.SelectedIndex = -1
            ComboBoxRisco.SelectedIndex = -1


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LimpaForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Changing KeyChar inside a KeyPress event changes the character the control receives, so a
    ''' typed "a" arrives as "A"; other characters pass through unchanged.
    ''' </summary>
    Public Sub Maiusculo(ByRef e As KeyPressEventArgs)

        If (Char.IsLower(e.KeyChar)) Then e.KeyChar = Char.ToUpper(e.KeyChar)

    End Sub

    ''' <summary>
    ''' Shows one client row in the form. Clearing first means no value from the client shown before
    ''' can survive in a field this row leaves unset. Carregafillcombo runs before any combo value
    ''' is assigned, and the condition and risk lookups below run only when those combos have items.
    ''' </summary>
    Public Sub PreencheForm(ByVal objDataRow As DataRow)
        Dim sL As String = String.Empty

        Try
            LimpaForm()
            Carregafillcombo()
            With objDataRow
                CodigoTextBox.Text = IIf(.Item("COD_CLIENTE") Is DBNull.Value, String.Empty, Trim(.Item("COD_CLIENTE").ToString))
                CnpjCpfTextBox.Text = IIf(.Item("CNPJ_CPF") Is DBNull.Value, String.Empty, Trim(.Item("CNPJ_CPF").ToString))
                ClienteTextBox.Text = IIf(.Item("NOME_FANTASIA") Is DBNull.Value, String.Empty, .Item("NOME_FANTASIA"))
                CepTextBox.Text = IIf(.Item("NRO_CEP") Is DBNull.Value, String.Empty, .Item("NRO_CEP").ToString)
                EnderecoTextBox.Text = IIf(.Item("NOME_LOGRADOURO") Is DBNull.Value, String.Empty, .Item("NOME_LOGRADOURO").ToString)
                NumeroTextBox.Text = IIf(CStr(.Item("nro_imovel").ToString) Is DBNull.Value, String.Empty, Trim(.Item("nro_imovel").ToString))
                ComplementoTextBox.Text = Trim(.Item("COMPLEMENTO").ToString)
                BairroTextBox.Text = IIf(.Item("BAIRRO") Is DBNull.Value, String.Empty, .Item("BAIRRO").ToString)
                CidadeTextBox.Text = .Item("MUNICIPIO").ToString
                EstadoComboBox.Text = .Item("DSC_UF").ToString
                If Not .Item("DTA_NASCIMENTO") Is DBNull.Value Then DataMaskedTextBox.Text = oData.DToC(.Item("DTA_NASCIMENTO"))
                InscricaoTextBox.Text = Trim(.Item("INSC_ESTADUAL").ToString)
                TipoDocumentoComboBox.Text = .Item("DSC_TIPO_DOCUMENTO").ToString
                DocumentoTextBox.Text = Trim(.Item("NRO_DOCUMENTO").ToString)
                SetorComboBox.Text = .Item("DSC_SETOR").ToString
                GrupoComboBox.Text = .Item("DSC_GRUPO").ToString
                If Not .Item("DTA_VENCIMENTO") Is DBNull.Value Then VencimentoMaskedTextBox.Text = oData.DToC(.Item("DTA_VENCIMENTO"))
                ' The label reads "Dias Carência" only when a due date was loaded (so the mask
                ' isn't the empty "  /  /") and drpesquisar also has one; otherwise it reads "Dias
                ' a Prazo".
                If VencimentoMaskedTextBox.Text <> "  /  /" AndAlso drpesquisar("dta_vencimento").ToString <> "" Then
                    DiasdeCarenciaLabel.Text = "Dias Carência"
                Else
                    DiasdeCarenciaLabel.Text = "Dias a Prazo"
                End If
                ' A blank grace-days value shows as "0" instead of staying empty.
                DiasdeCarenciaTextBox.Text = IIf(Trim(.Item("DIAS_CARENCIA").ToString) = "", "0", .Item("DIAS_CARENCIA").ToString)
                ' Each numeric field is padded to a fixed width (6 here, 10 for the credit limit,
                ' 11 for the commissions), and the padded text is then passed to oFuncao.Valor
                ' with 2 as the last argument.
                FaturaMaskedTextBox.Text = objSTR.PadL(.Item("PERCT_FATURA").ToString, 6, " ")
                oFuncao.Valor(Nothing, FaturaMaskedTextBox.Text, 6, 2)
                DescontoMaskedTextBox.Text = objSTR.PadL(.Item("DESCONTO").ToString, 6, " ")
                ' When the client type is blank, the combo's first item is used; an empty combo
                ' would raise an exception, and the Catch below reports it.
                TipoClienteComboBox.Text = IIf(.Item("DSC_TIPO_CLIENTE").ToString = String.Empty, TipoClienteComboBox.Items.Item(0), .Item("DSC_TIPO_CLIENTE").ToString)
                BloqueadoCheckBox.Checked = IIf(.Item("status_cliente").ToString = "B", True, False)
                SobreComboBox.Text = .Item("dsc_tipo_desconto").ToString

                ' A blank limiter code is stored as "N", which later disables SobreComboBox.
                LimitadorLabel.Text = IIf(.Item("cod_limitador_desconto").ToString = String.Empty, "N", .Item("cod_limitador_desconto").ToString)

                ' The promotion description is filled only when a promotion code exists, and a
                ' null description becomes empty text.
                If .Item("COD_PROMOCAO").ToString = "" Then
                    PromocaoTextBox.Text = String.Empty
                    PromocaoDescricaoLabel.Text = String.Empty
                Else
                    PromocaoTextBox.Text = .Item("COD_PROMOCAO").ToString
                    PromocaoDescricaoLabel.Text = GetValueDBNull(.Item("DSC_PROMOCAO"), String.Empty)
                End If

                SobrepoeLabel.Text = .Item("cod_sobreposicao_desconto").ToString

                JurosdiaMaskedTextBox.Text = objSTR.PadL(.Item("juros_dia").ToString, 6, " ")
                oFuncao.Valor(Nothing, JurosdiaMaskedTextBox.Text, JurosdiaMaskedTextBox.Text.Length, 2)
                EncargosMaskedTextBox.Text = objSTR.PadL(.Item("ENCARGOS").ToString, 6, " ")
                oFuncao.Valor(Nothing, EncargosMaskedTextBox.Text, EncargosMaskedTextBox.Text.Length, 2)
                ' Any value other than exactly "N", including an empty one, checks the box; the
                ' same holds for the corrected-value and coupon-debit flags.
                LimiteCreditoCheckBox.Checked = IIf(.Item("flag_limite_credito").ToString = "N", False, True)
                LimiteMaskedTextBox.Text = objSTR.PadL(.Item("VLR_LIMITE_CREDITO").ToString, 10, " ")
                oFuncao.Valor(Nothing, LimiteMaskedTextBox.Text, LimiteMaskedTextBox.Text.Length, 2)
                ValorCorrigidoCheckBox.Checked = IIf(.Item("flag_valor_corrigido").ToString = "N", False, True)
                DebitonoCupomCheckBox.Checked = IIf(.Item("flag_debito_cupom").ToString = "N", False, True)
                DiasBackupTextBox.Text = IIf(.Item("dias_backup").ToString = "", "0", .Item("dias_backup").ToString)
                ResponsavelTextBox.Text = .Item("COD_RESPONSAVEL").ToString
                ComissaodevendaMaskedTextBox.Text = objSTR.PadL(.Item("COMISSAO_VENDA").ToString, 11, " ")
                oFuncao.Valor(Nothing, ComissaodevendaMaskedTextBox.Text, ComissaodevendaMaskedTextBox.Text.Length, 2)
                ComissaodeEntregaMaskedTextBox.Text = objSTR.PadL(.Item("COMISSAO_ENTREGA").ToString, 11, " ")
                oFuncao.Valor(Nothing, ComissaodeEntregaMaskedTextBox.Text, ComissaodeEntregaMaskedTextBox.Text.Length, 2)
                ' Unlike the flags above, a blank ticket flag leaves the box unchecked, as "N"
                ' does.
                TicketSimplificadoCheckBox.Checked = IIf(.Item("flag_ticket_simplificado").ToString() = "N" Or .Item("flag_ticket_simplificado").ToString.Trim() = String.Empty, False, True)
                ' Dashes are removed before padding, so "3333-4444" becomes "33334444".
                FoneTextBox.Text = objSTR.PadL(.Item("nro_fone").ToString.Replace("-", ""), 9, " ").Trim
                CelularTextBox.Text = .Item("NRO_CELULAR").ToString
                FaxTextBox.Text = Trim(.Item("NRO_FAX").ToString)

                ' The label combines status and inclusion date: status "E" gives "EXCLUIDO - "
                ' plus the date, and any other status gives "ATIVO - " plus the date.
                AtivoLabel.Text = IIf(.Item("status_cliente") = "E", "EXCLUIDO", "ATIVO") & " - " & oData.DToC(.Item("dta_inclusao"))
                OnLineTextBox.Text = .Item("COD_EXTERNO").ToString
                PromocaosnLabel.Text = .Item("FLAG_FIXA_PROMOCAO").ToString
                ' Status "A" or "B" allows only deletion, "E" allows only reactivation, and any
                ' other value enables both buttons.
                If (.Item("status_cliente") = "A" Or .Item("status_cliente") = "B") Then
                    AtivaButton.Enabled = False
                    ExcluirButton.Enabled = True
                Else
                    If .Item("status_cliente") = "E" Then
                        AtivaButton.Enabled = True
                        ExcluirButton.Enabled = False
                    Else
                        AtivaButton.Enabled = True
                        ExcluirButton.Enabled = True
                    End If
                End If

                If .Item("NRO_DDD") Is DBNull.Value Or Trim(.Item("NRO_DDD").ToString) = String.Empty Then
                    DDDTextBox.Text = String.Empty
                Else
                    DDDTextBox.Text = Trim(.Item("NRO_DDD").ToString)
                End If

                ContatoTextBox.Text = .Item("NOME_CONTATO").ToString
                TipoContatoComboBox.Text = .Item("DSC_TIPO_CONTATO").ToString
                IsNull()
                ' The limit amount can be edited only when credit limiting is on, and the sales
                ' commission only when a responsible code is present.
                If LimiteCreditoCheckBox.Checked = False Then LimiteMaskedTextBox.Enabled = False
                If ResponsavelTextBox.Text = String.Empty Then ComissaodevendaMaskedTextBox.Enabled = False Else ComissaodevendaMaskedTextBox.Enabled = True
                ' The mileage flag is read from drpesquisar: null or "N" leaves the box unchecked,
                ' and any other value checks it.
                If drpesquisar("FLAG_MILHAGEM") Is DBNull.Value Then
                    MilhagemCheckBox.Checked = False
                Else
                    If drpesquisar("FLAG_MILHAGEM") = "N" Then
                        MilhagemCheckBox.Checked = False
                    Else
                        MilhagemCheckBox.Checked = True
                    End If
                End If
                ' Client type codes 1 and 2 disable the F8 and F11 buttons, and every other code
                ' enables them.
                If .Item("cod_tipo_cliente") = 1 OrElse .Item("cod_tipo_cliente") = 2 Then
                    F8Button.Enabled = False
                    F11Button.Enabled = False
                Else
                    F8Button.Enabled = True
                    F11Button.Enabled = True
                End If
                If LimitadorLabel.Text = "N" Then SobreComboBox.Enabled = False Else SobreComboBox.Enabled = True

                ' Builds text such as sAlteracao plus the date, then " Usuário:  X" and " Loja:
                ' Y", each added only when its column is non-null; with no change date the label
                ' is blank.
                If Not .Item("DTA_ALTERACAO") Is DBNull.Value Then
                    AlteracaoLabel.Text = sAlteracao & oData.DToC(.Item("DTA_ALTERACAO"))
                    If Not .Item("COD_USER") Is DBNull.Value Then AlteracaoLabel.Text += " Usuário: " & " " & Trim(.Item("COD_USER"))
                    If Not .Item("COD_LOJA") Is DBNull.Value Then AlteracaoLabel.Text += " Loja: " & Trim(.Item("COD_LOJA"))
                Else
                    AlteracaoLabel.Text = String.Empty
                End If


                ' "F" and "M" select one radio button and clear the other; any other value clears
                ' both.
                If .Item("FLAG_SEXO").ToString = "F" Then
                    FemininoRadioButton.Checked = True
                    MasculinoRadioButton.Checked = False
                Else
                    If .Item("FLAG_SEXO").ToString = "M" Then
                        MasculinoRadioButton.Checked = True
                        FemininoRadioButton.Checked = False

                    Else
                        MasculinoRadioButton.Checked = False
                        FemininoRadioButton.Checked = False
                    End If

                End If

                ' The carrier name is looked up only when COD_FABRICANTE is non-empty; otherwise
                ' the box keeps the blank set by LimpaForm.
                If Not String.Equals(.Item("COD_FABRICANTE").ToString, String.Empty) Then

                    TransportadorTextBox.Text = Diversos.GetNomeTab(.Item("COD_FABRICANTE"), "TRANSPORTADOR", "")

                End If

                SuframaTextBox.Text = .Item("COD_SUFRAMA").ToString.Trim

                ' A flag that IsEnumValue does not accept (result -1) selects NaoInformado instead
                ' of an invalid value.
                If clsEnum.IsEnumValue(Of enumindIEDest)(objDataRow.Item("flag_indIEDest").ToString.Trim) <> -1 Then

                    clsEnum.SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, clsEnum.ToEnumFromString(Of enumindIEDest)(objDataRow.Item("flag_indIEDest").ToString.Trim))

                Else

                    clsEnum.SetSelectedValue(Of enumindIEDest)(ComboBoxFlagindIEDest, enumindIEDest.NaoInformado)

                End If


                If objDataRow.Item("cod_condicao_cliente").ToString.Trim() <> "" AndAlso ComboBoxCondicao.Items.Count > 0 Then
                    Dim index As Integer
                    ' The code is padded to three characters and followed by " - ", so "7"
                    ' searches for items starting with "7   - ". FindString returns the first
                    ' match ignoring case, or -1, and -1 clears the selection.
                    index = ComboBoxCondicao.FindString(objDataRow.Item("cod_condicao_cliente").ToString.Trim.PadRight(3) + " - ")
                    ComboBoxCondicao.SelectedIndex = index
                End If


                If objDataRow.Item("cod_risco_cliente").ToString.Trim() <> "" AndAlso ComboBoxRisco.Items.Count > 0 Then
                    Dim index As Integer
                    ' Same prefix search as the condition combo, applied to the risk code.
                    index = ComboBoxRisco.FindString(objDataRow.Item("cod_risco_cliente").ToString.Trim.PadRight(3) + " - ")
                    ComboBoxRisco.SelectedIndex = index
                End If


            End With
            ' The handler is called directly, with throwaway arguments, after all fields are set,
            ' so it works on the loaded client type. Lertabela runs afterwards, and the name field
            ' then gets focus with its text selected for overwriting.
            TipoClienteComboBox_SelectedIndexChanged(New Object, New EventArgs)
            Lertabela()
            ClienteTextBox.Focus()
            ClienteTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Fills drpesquisar through oFuncao.Conferencia using objTable and the group, sector, type and
    ''' sex filters held in Formrelcli. A row with a non-empty cod_cliente is displayed; otherwise
    ''' bF4 is set before the F4 handler runs, so the handler sees the flag.
    ''' </summary>
    Private Sub Primeiro()
        Try
            Call oFuncao.Conferencia(objTable, drpesquisar, "", "", Formrelcli.sGrupo, Formrelcli.sSetor, Formrelcli.sTipo, Formrelcli.sSexo, Nothing, "")

            If Not drpesquisar Is Nothing AndAlso Not drpesquisar Is DBNull.Value AndAlso Not drpesquisar("cod_cliente").ToString = "" Then
                Call PreencheForm(drpesquisar)
            Else
                bF4 = True
                F4Button_Click(New Object, New EventArgs)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when SobreComboBox has text, after asking whether the discount overrides
    ''' the line and product block. The answer, with No as the default button, goes to Verificalabel
    ''' with the key "sobr". The result is True whatever the answer; with empty text no question is
    ''' asked and False is returned.
    ''' </summary>
    Private Function Sobre() As Boolean
        Dim sL As String = String.Empty
        Dim bRc As Boolean = False

        If SobreComboBox.Text <> String.Empty Then

            sL = "sobr"

            Verificalabel(sL, MessageBox.Show("Desconto SOBREPÕE Bloqueio de Linha e Produto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2))
            bRc = True
        End If

        Return (bRc)

    End Function

End Class
