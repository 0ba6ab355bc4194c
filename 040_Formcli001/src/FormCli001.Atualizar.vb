' Saves edits to an existing client from this form to the database in up to four stages. Each
' stage reuses the shared command oComando: it clears the parameters, adds new ones, sets the
' connection and SQL text taken from TorneRia.ComandoTxt, then runs it through
' _oAdo.GenericExecSqlNonQuery. If the chosen client type maps to a code other than "3", "4" or
' the stored one, the client must have no debt, and dependent data is then updated or InserirDep
' is called. Otherwise only the credit-limit flag is written, and only if it changed. The main
' client row is then rewritten from the form, and the contact is updated, cleared or inserted
' depending on what the stored row drpesquisar already holds.
Imports Conexao.ConexaoSQL
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports TorneRia
Imports Sel001

Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

#Region " Functions "


    ''' <summary>
    ''' Expects drpesquisar to hold the client as loaded, with the columns COD_TIPO_CLIENTE,
    ''' flag_limite_credito, STATUS_CLIENTE, nome_contato, cod_tipo_contato, dsc_contato and
    ''' ns_contato. Parameters are always rebuilt from the current control values, so the form must
    ''' be filled before calling.
    ''' </summary>
    Private Function Atualizar() As Boolean

        ' Holds the SQL text returned by TorneRia.ComandoTxt before it is assigned to
        ' oComando.CommandText.
        Dim sErro As String = Nothing

        Dim UM As New EventArgs
        Dim DOIS As New Object
        Dim sVencimento As New String(String.Empty)
        Dim sEstado As New String(String.Empty)
        Dim VlrDiv As New String(String.Empty)

        ' A fresh FormImprime is created only to compute the client's debt through
        ' AtualizaValores, and objTable is recreated so the dependent read starts from an empty
        ' table.
        frmimprime = New FormImprime
        objTable = New DataTable

        Try

            ' GetCodTab is evaluated up to three times on the same combo text. The block runs only
            ' when the resulting code differs from all of "3", "4" and the type stored in
            ' drpesquisar.
            If TorneRia.Diversos.GetCodTab(TipoClienteComboBox.Text, "CLIENTE", "") <> "3" AndAlso
              TorneRia.Diversos.GetCodTab(TipoClienteComboBox.Text, "CLIENTE", "") <> "4" AndAlso
              TorneRia.Diversos.GetCodTab(TipoClienteComboBox.Text, "CLIENTE", "") <> drpesquisar("COD_TIPO_CLIENTE") Then

                ' AtualizaValores fills VlrDiv with the debt as text. An empty result or exactly
                ' "0,00" counts as no debt; any other text, including another spelling of zero,
                ' blocks the update.
                frmimprime.AtualizaValores(VlrDiv, drpesquisar)
                If (VlrDiv <> String.Empty) AndAlso (VlrDiv <> "0,00") Then
                    MessageBox.Show("Cliente Possui Dívida, Não Foi Possível Atualizar o Cadastro !", "Atenção",
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' Leaving here still runs the Finally block, so oMsg is closed even though
                    ' nothing was written.
                    Exit Function
                End If

                '#[3][Atualiza Dependente]
                oComando.CommandText = TorneRia.ComandoTxt.selectDependProperty(CodigoTextBox.Text, "", Nothing, "")
                oComando.Connection = Conexao.GenericCommand.GenericConnection

                ' The read result decides the path: on failure, InserirDep is called directly. On
                ' success, the rows are searched for a dependent whose nome_consumidor equals the
                ' client name.
                If _oAdo.GenericReadSql(objTable, oComando, "DEPENDENTE", Nothing, True) Then
                    Dim i As Integer
                    Dim sCodDependente As New String(String.Empty)
                    Dim sCodConsumidor As New String(String.Empty)

                    ' When several rows match the name, the last one wins because each match
                    ' overwrites both codes. With no match, both stay empty and the code later
                    ' falls through to InserirDep.
                    For i = 0 To objTable.Rows.Count - 1
                        If objTable.Rows(i)("nome_consumidor").ToString() = ClienteTextBox.Text Then
                            sCodDependente = objTable.Rows(i)("cod_dependente").ToString()
                            sCodConsumidor = objTable.Rows(i)("cod_consumidor").ToString()
                        End If
                    Next

                    Try
                        ' Statement "A" runs first with @BLOQ "E". Only if it succeeds does the
                        ' code go on to update the matched dependent with statement "B" or insert
                        ' a new one.
                        sErro = TorneRia.ComandoTxt.Atualizar_Cliente("A")

                        oComando.Parameters.Clear()

                        With oComando.Parameters
                            .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                            .AddWithValue("@BLOQ", "E")
                        End With

                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                        oComando.CommandText = sErro

                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                            ' Both codes must be present to update the existing dependent with
                            ' @BLOQ "A"; otherwise a new dependent is inserted instead.
                            If sCodDependente <> String.Empty AndAlso sCodConsumidor <> String.Empty Then
                                sErro = TorneRia.ComandoTxt.Atualizar_Cliente("B")

                                oComando.Parameters.Clear()

                                With oComando.Parameters
                                    .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                                    .AddWithValue("@CODDEP", sCodDependente)
                                    .AddWithValue("@CODCON", sCodConsumidor)
                                    .AddWithValue("@BLOQ", "A")
                                End With

                                oComando.Connection = Conexao.GenericCommand.GenericConnection
                                oComando.CommandText = sErro
                                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
                            Else
                                InserirDep()
                            End If
                        End If

                    Catch ex As Exception
                        ' Errors in the dependent stage are shown and end the method, so the
                        ' client row below is not updated.
                        MessageBox.Show(Me, ex.Message, "Erro Atualizar1", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Function
                    End Try

                Else
                    Try
                        InserirDep()

                    Catch ex As Exception
                        ' Here an InserirDep failure is only shown, and execution continues with
                        ' the client-row update.
                        MessageBox.Show(Me, ex.Message, "Erro Atualizar2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If

            ElseIf drpesquisar("flag_limite_credito").ToString() <> IIf(LimiteCreditoCheckBox.Checked = True, "S", "N") Then
                '#[2][Atualiza Dados de Limite de Crédito] Cliente 
                sErro = TorneRia.ComandoTxt.Atualizar_Cliente("C")

                ' Reached only when the type test above is false, that is, for types "3", "4" or
                ' an unchanged type. Statement "C" writes just the S/N credit flag, and only if it
                ' differs from flag_limite_credito.
                oComando.Parameters.Clear()

                With oComando.Parameters
                    .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                    .AddWithValue("@FLIMITE", IIf(LimiteCreditoCheckBox.Checked = True, "S", "N"))
                End With

                oComando.Connection = Conexao.GenericCommand.GenericConnection
                oComando.CommandText = sErro
                _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)

            End If

            '#[4][Atualiza Dados do Cliente]
            If ClienteTextBox.Text <> String.Empty Then

                ' Statement "D" rewrites the whole client row and runs only when a name is
                ' entered. VerificarDadosAdicionais fills sEstado by reference before the
                ' parameters are built.
                sErro = TorneRia.ComandoTxt.Atualizar_Cliente("D")

                VerificarDadosAdicionais(sEstado)

                oComando.Parameters.Clear()

                With oComando.Parameters
                    .AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))
                    .AddWithValue("@NOMERAZAO", Trim(ClienteTextBox.Text))
                    ' Empty text fields are sent as DBNull instead of empty strings, so the column
                    ' is cleared, not set to "".
                    .AddWithValue("@CNPJCPF", IIf(CnpjCpfTextBox.Text = String.Empty, System.DBNull.Value, CnpjCpfTextBox.Text))
                    .AddWithValue("@NOMEFANTASIA", Trim(ClienteTextBox.Text))
                    .AddWithValue("@CEP", IIf(CepTextBox.Text = String.Empty, System.DBNull.Value, Trim(CepTextBox.Text)))
                    .AddWithValue("@ENDERECO", IIf(EnderecoTextBox.Text = String.Empty, System.DBNull.Value, EnderecoTextBox.Text))
                    ' Val stops at the first non-digit, so "12A" becomes 12. An empty or
                    ' non-numeric field gives 0, which is stored as DBNull.
                    .AddWithValue("@NUMERO", IIf(Trim(CStr(Val(NumeroTextBox.Text))) = 0, System.DBNull.Value, Trim(CStr(Val(NumeroTextBox.Text)))))
                    .AddWithValue("@COMPL", IIf(ComplementoTextBox.Text = String.Empty, System.DBNull.Value, ComplementoTextBox.Text))
                    .AddWithValue("@BAIR", IIf(BairroTextBox.Text = String.Empty, System.DBNull.Value, BairroTextBox.Text))
                    .AddWithValue("@MUN", IIf(CidadeTextBox.Text = String.Empty, System.DBNull.Value, CidadeTextBox.Text))

                    ' An empty state from VerificarDadosAdicionais is stored as DBNull.
                    If sEstado <> "" Then
                        .AddWithValue("@ESTADO", sEstado)

                    Else
                        .AddWithValue("@ESTADO", System.DBNull.Value)

                    End If
                    ' sPais is a field set elsewhere in the form and is passed unchanged.
                    .AddWithValue("@PA", sPais)
                    .AddWithValue("@ESTADUAL", IIf(InscricaoTextBox.Text = String.Empty, System.DBNull.Value, InscricaoTextBox.Text))
                    ' Combo texts are turned into table codes by GetCodTab, with DBNull passed as
                    ' its third argument for these lookups.
                    .AddWithValue("@TIPODOCUMENTO", TorneRia.Diversos.GetCodTab(TipoDocumentoComboBox.Text, "DOCUMENTO", System.DBNull.Value))
                    .AddWithValue("@DOCUMENTO", IIf(DocumentoTextBox.Text = String.Empty, System.DBNull.Value, DocumentoTextBox.Text))
                    .AddWithValue("@GRUPO", TorneRia.Diversos.GetCodTab(GrupoComboBox.Text, "GRUPO", System.DBNull.Value))
                    .AddWithValue("@SETOR", TorneRia.Diversos.GetCodTab(SetorComboBox.Text, "SETOR", System.DBNull.Value))
                    .AddWithValue("@TIPOCLIENTE", TorneRia.Diversos.GetCodTab(TipoClienteComboBox.Text, "CLIENTE", System.DBNull.Value))

                    ' A client already stored with status "E" keeps it regardless of the checkbox.
                    ' Otherwise the checkbox gives "B" when checked and "A" when not.
                    If (drpesquisar("STATUS_CLIENTE").ToString() = "E") Then
                        .AddWithValue("@STATUS", "E")
                    Else
                        .AddWithValue("@STATUS", IIf(BloqueadoCheckBox.Checked = True, "B", "A"))
                    End If

                    sVencimento = VencimentoMaskedTextBox.Text
                    ' An untouched date mask such as "  /  /" becomes blank once the slashes are
                    ' removed and trimmed, so it is stored as DBNull. A filled date is converted
                    ' by oData.CToS and given the time 23:59:59, so the whole due day is included.
                    If (Trim(sVencimento.Replace("/", "")) = String.Empty) Then
                        .AddWithValue("@VENCIMENTO", System.DBNull.Value)
                    Else
                        .AddWithValue("@VENCIMENTO", oData.CToS(sVencimento) & " 23:59:59")
                    End If

                    .AddWithValue("@CARENCIA", IIf(DiasdeCarenciaTextBox.Text = String.Empty, System.DBNull.Value, Val(DiasdeCarenciaTextBox.Text)))
                    .AddWithValue("@FATURA", IIf(FaturaMaskedTextBox.Text = String.Empty, System.DBNull.Value, Val(FaturaMaskedTextBox.Text)))
                    ' The comma is swapped for a dot because Val only reads "." as the decimal
                    ' separator: "12,5" becomes "12.5", which gives 12.5.
                    .AddWithValue("@DESC", IIf(DescontoMaskedTextBox.Text = String.Empty, System.DBNull.Value, Val(DescontoMaskedTextBox.Text.Replace(",", "."))))
                    .AddWithValue("@TIPODESCONTO", TorneRia.Diversos.GetCodTab(SobreComboBox.Text, "SOBRE", System.DBNull.Value))

                    ' The discount value, together with LimitadorLabel, decides @TESTE. A positive
                    ' discount gives "L" when the label is "L" and "S" otherwise. A zero discount
                    ' gives "S" when the label is "S" and "N" otherwise.
                    Dim nvlrdesconto As Double = Val(Trim(DescontoMaskedTextBox.Text.Replace(",", ".")))
                    If nvlrdesconto > 0 Then
                        If LimitadorLabel.Text = "L" Then
                            .AddWithValue("@TESTE", "L")
                        Else
                            .AddWithValue("@TESTE", "S")
                        End If
                    ElseIf nvlrdesconto = 0 Then
                        If LimitadorLabel.Text = "S" Then
                            .AddWithValue("@TESTE", "S")
                        Else
                            .AddWithValue("@TESTE", "N")
                        End If
                    End If

                    .AddWithValue("@PROMO", IIf(Trim(PromocaoTextBox.Text) = String.Empty, System.DBNull.Value, Trim(PromocaoTextBox.Text)))
                    ' An empty SobrepoeLabel defaults the overlap flag to "N".
                    .AddWithValue("@SOBREPOSICAODESCONTO", IIf(SobrepoeLabel.Text.ToString = "", "N", Trim(SobrepoeLabel.Text)))
                    ' IIf evaluates both branches, so LerDecimal always runs on the raw text.
                    ' An empty or non-numeric field is read as 0 and stored as DBNull.
                    .AddWithValue("@JUROS", IIf(LerDecimal(JurosdiaMaskedTextBox.Text) = 0, System.DBNull.Value, LerDecimal(JurosdiaMaskedTextBox.Text)))
                    .AddWithValue("@ENC", IIf(LerDecimal(EncargosMaskedTextBox.Text) = 0, System.DBNull.Value, LerDecimal(EncargosMaskedTextBox.Text)))
                    .AddWithValue("@LIMITECREDITO", IIf(LimiteCreditoCheckBox.Checked = True, "S", "N"))
                    ' The zero test parses the raw text, but the stored value is parsed after
                    ' removing "." characters and trimming.
                    .AddWithValue("@VLRLIMITE", IIf(LerDecimal(LimiteMaskedTextBox.Text) = 0, System.DBNull.Value, LerDecimal(Trim(LimiteMaskedTextBox.Text.Replace(".", "")))))
                    .AddWithValue("@VALORCORRIGIDO", IIf(ValorCorrigidoCheckBox.Checked = True, "S", "N"))
                    .AddWithValue("@DEBITOCUPOM", IIf(DebitonoCupomCheckBox.Checked = True, "S", "N"))
                    ' A backup day count of 0 or a blank field is stored as DBNull.
                    .AddWithValue("@BACKUP", IIf(Val(Trim(DiasBackupTextBox.Text)) = 0, System.DBNull.Value, Val(Trim(DiasBackupTextBox.Text))))
                    .AddWithValue("@RESPONSAVEL", IIf(ResponsavelTextBox.Text = String.Empty, System.DBNull.Value, Trim(ResponsavelTextBox.Text)))

                    ' Both commission fields follow the same pattern as @VLRLIMITE: the zero test
                    ' uses the raw text, while the stored value is read with dots removed.
                    .AddWithValue("@COMISSAOVENDA", IIf(LerDecimal(ComissaodevendaMaskedTextBox.Text) = 0, System.DBNull.Value, LerDecimal(Trim(ComissaodevendaMaskedTextBox.Text.Replace(".", "")))))
                    .AddWithValue("@COMISSAOENTREGA", IIf(LerDecimal(ComissaodeEntregaMaskedTextBox.Text) = 0, System.DBNull.Value,
                      LerDecimal(Trim(ComissaodeEntregaMaskedTextBox.Text.Replace(".", "")))))
                    .AddWithValue("@TICKETSIMPLIFICADO", IIf(TicketSimplificadoCheckBox.Checked = True, "S", "N"))
                    .AddWithValue("@SEN", CodigoTextBox.Text)
                    .AddWithValue("@FONE", IIf(FoneTextBox.Text.Trim() = String.Empty, System.DBNull.Value, FoneTextBox.Text.Trim()))
                    .AddWithValue("@FAX", IIf(FaxTextBox.Text = String.Empty, System.DBNull.Value, FaxTextBox.Text))
                    .AddWithValue("@CELULAR", IIf(CelularTextBox.Text = String.Empty, System.DBNull.Value, CelularTextBox.Text))
                    .AddWithValue("@ddd", Trim(DDDTextBox.Text))

                    ' sVencimento is reused for the birth date. Here oData.CToS is applied without
                    ' an added time, and a blank mask again gives DBNull.
                    sVencimento = DataMaskedTextBox.Text
                    .AddWithValue("@FIXA", Trim(PromocaosnLabel.Text))
                    If Trim(sVencimento.Replace("/", "")) = String.Empty Then
                        .AddWithValue("@NASC", System.DBNull.Value)
                    Else
                        .AddWithValue("@NASC", oData.CToS(sVencimento))
                    End If

                    .AddWithValue("@EXTERNO", IIf(OnLineTextBox.Text = String.Empty, System.DBNull.Value, OnLineTextBox.Text))

                    ' The mileage flag is sent as "S" or "N" and is never null.
                    If MilhagemCheckBox.Checked = True Then
                        .AddWithValue("@MILHAGEN", "S")
                    Else
                        .AddWithValue("@MILHAGEN", "N")
                    End If

                    ' With a company row, the store code and its DTA_FATURAMENTO are used as the
                    ' change date. Without one, the store is DBNull and the change date is the
                    ' current time formatted by oData.DToST.
                    If drEmpresa IsNot Nothing Then
                        .AddWithValue("@CODLOJA", Trim(drEmpresa("COD_LOJA")))
                        .AddWithValue("@DTAALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                    Else
                        .AddWithValue("@CODLOJA", System.DBNull.Value)
                        .AddWithValue("@DTAALTERACAO", oData.DToST(Date.Now, False))

                    End If


                    If sUser IsNot Nothing Then
                        .AddWithValue("@CODUSER", sUser)

                    Else
                        .AddWithValue("@CODUSER", System.DBNull.Value)

                    End If

                    ' Sex is taken from whichever radio button is checked, and is DBNull when
                    ' neither is.
                    If MasculinoRadioButton.Checked = True Then
                        .AddWithValue("@SEXO", "M")

                    ElseIf FemininoRadioButton.Checked = True Then
                        .AddWithValue("@SEXO", "F")

                    Else
                        .AddWithValue("@SEXO", System.DBNull.Value)

                    End If

                    ' The PBM flag is fixed to "N" with no code on every update from this form.
                    .AddWithValue("@FLGPBM", "N")
                    .AddWithValue("@CODPBM", System.DBNull.Value)

                    .AddWithValue("@CODFABRICANTE", TorneRia.Diversos.GetCodTab(TransportadorTextBox.Text, "TRANSPORTADOR", System.DBNull.Value))
                    .AddWithValue("@CODSUFRAMA", Trim(SuframaTextBox.Text))

                    ' Combo items carry a code and text joined by " - ". The piece that
                    ' objSTR.RetString returns for index 1 is stored, and an empty combo is stored
                    ' as DBNull.
                    .AddWithValue("@CODCONDICAOCLIENTE", If(ComboBoxCondicao.Text.Trim <> String.Empty, objSTR.RetString(ComboBoxCondicao.Text, " - ", 1).Trim, System.DBNull.Value))
                    .AddWithValue("@CODRISCOCLIENTE", If(ComboBoxRisco.Text.Trim <> String.Empty, objSTR.RetString(ComboBoxRisco.Text, " - ", 1).Trim, System.DBNull.Value))
                    .AddWithValue("@FLAGINDIEDEST", If(ComboBoxFlagindIEDest.Text.Trim <> String.Empty, objSTR.RetString(ComboBoxFlagindIEDest.Text, " - ", 1).Trim, System.DBNull.Value))

                End With

                oComando.Connection = Conexao.GenericCommand.GenericConnection
                oComando.CommandText = sErro

                ' The contact stage runs only after the client row is written. A failure here
                ' shows a message instead of throwing.
                If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then

                    ' The stored row counts as having a contact when any of name, type or
                    ' description is present. In that case, statements "E", "F" or "G" change the
                    ' existing contact.
                    If drpesquisar("nome_contato").ToString() <> String.Empty OrElse
                              drpesquisar("cod_tipo_contato") IsNot DBNull.Value OrElse
                                drpesquisar("dsc_contato").ToString() <> String.Empty Then
                        ' A contact typed on the form with a real type selected, not empty and not
                        ' the "ADICIONAR..." entry, overwrites the stored contact through
                        ' statement "E".
                        If ContatoTextBox.Text <> String.Empty AndAlso TipoContatoComboBox.Text <> "ADICIONAR..." AndAlso TipoContatoComboBox.Text <> String.Empty Then

                            sErro = TorneRia.ComandoTxt.Atualizar_Cliente("E")

                            oComando.Parameters.Clear()
                            With oComando.Parameters
                                .AddWithValue("@CODCLIENTE", Trim(CodigoTextBox.Text))
                                .AddWithValue("@NOMECONT", IIf(ContatoTextBox.Text = String.Empty, System.DBNull.Value, Trim(ContatoTextBox.Text)))
                                .AddWithValue("@DESCRICAO", TipoContatoComboBox.Text)
                                .AddWithValue("TPCONTATO", TorneRia.Diversos.GetCodTab(TipoContatoComboBox.Text, "CONTATO", System.DBNull.Value))

                            End With

                        ElseIf drpesquisar("nome_contato").ToString() <> String.Empty AndAlso
                                   drpesquisar("cod_tipo_contato") Is DBNull.Value Then
                            ' When the form has no usable contact, statement "F" is chosen if the
                            ' stored contact has a name but no type. It is sent only the client
                            ' code.
                            sErro = TorneRia.ComandoTxt.Atualizar_Cliente("F")

                            oComando.Parameters.Clear()
                            oComando.Parameters.AddWithValue("@CODCLI", CodigoTextBox.Text)
                        Else

                            ' For any other stored contact, statement "G" is sent the client code
                            ' and the code looked up for the current type text.
                            sErro = TorneRia.ComandoTxt.Atualizar_Cliente("G")

                            oComando.Parameters.Clear()
                            With oComando.Parameters
                                .AddWithValue("@CODCLI", CodigoTextBox.Text)
                                .AddWithValue("@TPCONT", TorneRia.Diversos.GetCodTab(TipoContatoComboBox.Text, "CONTATO", System.DBNull.Value))
                            End With

                        End If

                        oComando.Connection = Conexao.GenericCommand.GenericConnection
                        oComando.CommandText = sErro
                        ' On success, the progress window is only refreshed if it is visible.
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                            If oMsg.Visible Then
                                oMsg.Refresh()

                            End If

                        Else
                            MessageBox.Show(Me, "Não Foi Possível Atualizar Dados do Cliente !", "Atenção",
                          MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                    Else

                        ' With no stored contact, one is inserted only if the form has a name and
                        ' a real type. Otherwise nothing is written for the contact.
                        If ContatoTextBox.Text <> String.Empty AndAlso
                           TipoContatoComboBox.Text <> "ADICIONAR..." AndAlso
                           TipoContatoComboBox.Text <> String.Empty Then

                            sErro = TorneRia.ComandoTxt.Inserir_Contato

                            oComando.Parameters.Clear()
                            With oComando.Parameters
                                .AddWithValue("@CODCLI", CodigoTextBox.Text)
                                ' The new sequence number is one more than the stored ns_contato.
                                ' A DBNull or empty value reads as 0, so the first contact gets 1,
                                ' and a stored 3 gives 4.
                                .AddWithValue("@NSCONT", Val(drpesquisar("ns_contato").ToString()) + 1)
                                .AddWithValue("@NOMECONT", IIf(ContatoTextBox.Text = String.Empty, System.DBNull.Value, Trim(ContatoTextBox.Text)))
                                .AddWithValue("@DESCRICAO", TipoContatoComboBox.Text)
                                .AddWithValue("@TPCONT", TorneRia.Diversos.GetCodTab(TipoContatoComboBox.Text, "CONTATO", System.DBNull.Value))
                            End With

                            oComando.Connection = Conexao.GenericCommand.GenericConnection
                            oComando.CommandText = sErro
                            If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) = True Then
                                If oMsg.Visible Then
                                    oMsg.Refresh()
                                End If
                            Else
                                MessageBox.Show(Me, "Não Foi Possível Atualizar Dados do Cliente !", "Atenção",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If


                        End If
                    End If


                Else
                    MessageBox.Show(Me, "Não Foi Possível Atualizar Dados do Cliente !", "Atenção",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else
                ' With no name, oMsg is closed before the warning so the message box is not hidden
                ' behind it. Focus then returns to the name field.
                Auxiliar.FechaShow(oMsg)
                MessageBox.Show(Me, "Informe Nome !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClienteTextBox.Focus()

            End If


        Catch ex As Exception
            ' Any error not handled above is rethrown with "Atualizar" and a line break placed
            ' before the original message.
            Throw New Exception("Atualizar" & vbCrLf & ex.Message)


        Finally
            ' Runs on every exit path, including the early Exit Function calls, so the progress
            ' window is closed whatever the outcome.
            Auxiliar.FechaShow(oMsg)

        End Try

    End Function

    ''' <summary>
    ''' Returns 0 for empty, null-trimmed or unparsable text because TryParse leaves nValor at 0
    ''' when it fails. Callers rely on this 0 to send DBNull.
    ''' </summary>
    Private Function LerDecimal(ByVal sTexto As String) As Decimal
        Dim nValor As Decimal = 0
        ' Parsing uses Decimal.TryParse with the current culture, unlike the Val calls above,
        ' which always treat "." as the decimal separator.
        Decimal.TryParse(Trim(sTexto), nValor)
        Return nValor
    End Function
#End Region

End Class
