' Builds the parameter list of the shared command oComando for saving a customer record. Depending
' on the iden flag, the values come either from nearly every field on the form or from a few
' identification fields plus fixed defaults. Both branches add the same parameter names, so the
' SQL text that oComando carries can serve either mode. The rest of the file holds small helpers:
' a string-to-FuncEnum parser, colour toggles for two check boxes, and a one-shot timer that calls
' objAUX.WinTop000 with the form's handle.
Imports TorneRia.Diversos
Imports TorneRia.Publicas
Imports AlmeVik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Microsoft.Reporting.WinForms


Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When iden is False the full record is taken from the controls; when True only code, name,
    ''' CNPJ/CPF, document, promotion and phones are read and every other column gets a constant or
    ''' DBNull.Value.
    ''' </summary>
    Private Sub Sqlparameters(Optional iden As Boolean = False)

        Dim strData As String = New String(String.Empty)

        Try

            ' Reads the "Geral"/"Pais" setting into sPais before any parameter is added, because
            ' both branches bind @PA to sPais.
            Configuracao(Me, "Geral", "Pais", sPais, ConfiguracaoEnum.LER, String.Empty, sCodLoja, TipoConexao.WRITE, "RW")

            ' Parameters are only appended here, never cleared, so the caller must pass a command
            ' whose collection is empty; a second call on the same command adds every name again.
            With oComando.Parameters

                If Not iden Then

                    Dim Obs As String = ""

                    VerificarDadosAdicionais(Obs)

                    .AddWithValue("@CODIGO", CodigoTextBox.Text)
                    ' Single quotes are stripped from free-text fields, and both NOMERAZAO and
                    ' NOMEFANTASIA are filled from the same ClienteTextBox.
                    .AddWithValue("@NOMERAZAO", Trim(ClienteTextBox.Text).Replace("'", ""))
                    ' Empty text is sent as DBNull.Value rather than an empty string; text holding
                    ' only spaces is not empty and is sent as typed.
                    .AddWithValue("@CNPJCPF", IIf(CnpjCpfTextBox.Text = String.Empty, DBNull.Value, CnpjCpfTextBox.Text))
                    .AddWithValue("@NOMEFANTASIA", Trim(ClienteTextBox.Text).Replace("'", ""))
                    .AddWithValue("@CEP", IIf(CepTextBox.Text = String.Empty, DBNull.Value, Trim(CepTextBox.Text)))
                    .AddWithValue("@ENDERECO", IIf(EnderecoTextBox.Text = String.Empty, DBNull.Value, EnderecoTextBox.Text.Replace("'", "")))
                    ' Val yields 0 for text that does not start with a number, so "abc" and "0"
                    ' both become NULL, while "12A" is stored as 12.
                    .AddWithValue("@NUMERO", IIf(Val(NumeroTextBox.Text) = 0, DBNull.Value, Val(Trim(NumeroTextBox.Text))))
                    .AddWithValue("@COMPL", IIf(ComplementoTextBox.Text = String.Empty, DBNull.Value, ComplementoTextBox.Text.Replace("'", "")))
                    .AddWithValue("@BAIR", IIf(BairroTextBox.Text = String.Empty, DBNull.Value, BairroTextBox.Text.Replace("'", "")))
                    .AddWithValue("@MUN", IIf(CidadeTextBox.Text = String.Empty, DBNull.Value, CidadeTextBox.Text.Replace("'", "")))
                    .AddWithValue("@ESTADO", TorneRia.Diversos.GetCodTab(EstadoComboBox.Text, "UF", DBNull.Value))
                    .AddWithValue("@PA", sPais)
                    ' The full branch formats the inclusion date with DToS, while the iden branch
                    ' uses DToST(Date.Now, False).
                    .AddWithValue("@INCLUSAO", oData.DToS(Date.Now))
                    .AddWithValue("@ESTADUAL", IIf(InscricaoTextBox.Text = String.Empty, DBNull.Value, InscricaoTextBox.Text))
                    .AddWithValue("@TIPODOCUMENTO", TorneRia.Diversos.GetCodTab(TipoDocumentoComboBox.Text, "DOCUMENTO", DBNull.Value))
                    .AddWithValue("@DOCUMENTO", IIf(DocumentoTextBox.Text = String.Empty, DBNull.Value, DocumentoTextBox.Text))
                    .AddWithValue("@GRUPO", TorneRia.Diversos.GetCodTab(GrupoComboBox.Text, "GRUPO", DBNull.Value))
                    .AddWithValue("@SETOR", TorneRia.Diversos.GetCodTab(SetorComboBox.Text, "SETOR", DBNull.Value))
                    .AddWithValue("@TIPOCLIENTE", TorneRia.Diversos.GetCodTab(TipoClienteComboBox.Text, "CLIENTE", DBNull.Value))
                    .AddWithValue("@STATUS", IIf(BloqueadoCheckBox.Checked, "B", "A"))
                    strData = VencimentoMaskedTextBox.Text
                    ' A blank masked date still contains its separators, e.g. "  /  /"; removing
                    ' "/" and "\" and trimming leaves "", which maps to NULL. Otherwise the date
                    ' goes through CToS and " 23:59:59" is appended.
                    If Trim(strData.Replace("/", "").Replace("\", "")) = "" Then
                        .AddWithValue("@VENCIMENTO", DBNull.Value)
                    Else
                        .AddWithValue("@VENCIMENTO", oData.CToS(strData) + " 23:59:59")
                    End If
                    .AddWithValue("@CARENCIA", IIf(DiasdeCarenciaTextBox.Text = String.Empty, DBNull.Value, Val(DiasdeCarenciaTextBox.Text)))
                    .AddWithValue("@FATURA", IIf(FaturaMaskedTextBox.Text = String.Empty, DBNull.Value, Val(FaturaMaskedTextBox.Text)))
                    ' If is used with DirectCast so that Decimal and DBNull share the type Object.
                    ' Decimal.Parse throws on non-numeric text, and that exception reaches the
                    ' Catch below.
                    .AddWithValue("@DESC", If(DescontoMaskedTextBox.Text = String.Empty, DirectCast(DBNull.Value, Object), Decimal.Parse(DescontoMaskedTextBox.Text)))
                    .AddWithValue("@TIPODESCONTO", TorneRia.Diversos.GetCodTab(SobreComboBox.Text, "SOBRE", DBNull.Value))
                    ' Both outcomes send the label text, with only the non-"N" case trimmed.
                    .AddWithValue("@TESTE", IIf(LimitadorLabel.Text = "N", "N", Trim(LimitadorLabel.Text)))
                    .AddWithValue("@PROMO", IIf(Trim(PromocaoTextBox.Text) = String.Empty, DBNull.Value, Trim(PromocaoTextBox.Text)))
                    ' msgSobr holds an earlier message-box answer; only Yes stores "S".
                    .AddWithValue("@SOBREPOSICAODESCONTO", IIf(msgSobr = MsgBoxResult.Yes, "S", "N"))
                    ' Zero is treated as absent, so a rate of 0 is stored as NULL, not 0; the same
                    ' holds for ENC, VLRLIMITE and both commissions.
                    .AddWithValue("@JUROS", IIf(LerDecimal(JurosdiaMaskedTextBox.Text) = 0, DBNull.Value, LerDecimal(JurosdiaMaskedTextBox.Text)))
                    .AddWithValue("@ENC", IIf(LerDecimal(EncargosMaskedTextBox.Text) = 0, DBNull.Value, LerDecimal(EncargosMaskedTextBox.Text)))
                    .AddWithValue("@LIMITECREDITO", IIf(LimiteCreditoCheckBox.Checked, "S", "N"))
                    .AddWithValue("@VLRLIMITE", IIf(LerDecimal(LimiteMaskedTextBox.Text) = 0, DBNull.Value, LerDecimal(LimiteMaskedTextBox.Text)))
                    .AddWithValue("@VALORCORRIGIDO", IIf(ValorCorrigidoCheckBox.Checked, "S", "N"))
                    .AddWithValue("@DEBITOCUPOM", IIf(DebitonoCupomCheckBox.Checked, "S", "N"))
                    .AddWithValue("@BACKUP", IIf(Val(DiasBackupTextBox.Text) = 0, DBNull.Value, Val(Trim(DiasBackupTextBox.Text))))
                    ' Unlike most fields, an empty responsible name is stored as "" rather than
                    ' NULL.
                    .AddWithValue("@RESPONSAVEL", IIf(ResponsavelTextBox.Text = String.Empty, "", ResponsavelTextBox.Text))
                    .AddWithValue("@COMISSAOVENDA", IIf(LerDecimal(ComissaodevendaMaskedTextBox.Text) = 0, DBNull.Value, LerDecimal(ComissaodevendaMaskedTextBox.Text)))
                    .AddWithValue("@COMISSAOENTREGA", IIf(LerDecimal(ComissaodeEntregaMaskedTextBox.Text) = 0, DBNull.Value, LerDecimal(ComissaodeEntregaMaskedTextBox.Text)))
                    .AddWithValue("@TICKETSIMPLIFICADO", IIf(TicketSimplificadoCheckBox.Checked, "S", "N"))
                    ' SEN receives the trimmed code, while @CODIGO above receives
                    ' CodigoTextBox.Text untrimmed.
                    .AddWithValue("@SEN", Trim(CodigoTextBox.Text))
                    .AddWithValue("@FONE", IIf(FoneTextBox.Text.Trim() = String.Empty, DBNull.Value, FoneTextBox.Text.Trim()))
                    .AddWithValue("@FAX", IIf(FaxTextBox.Text = String.Empty, DBNull.Value, FaxTextBox.Text))
                    .AddWithValue("@CELULAR", IIf(CelularTextBox.Text = String.Empty, DBNull.Value, CelularTextBox.Text))
                    ' An empty DDD is sent as "", whereas the iden branch sends NULL.
                    .AddWithValue("@ddd", Trim(DDDTextBox.Text))
                    strData = DataMaskedTextBox.Text
                    If Trim(strData.Replace("/", "").Replace("\", "")) = "" Then
                        .AddWithValue("@NASC", DBNull.Value)
                    Else
                        .AddWithValue("@NASC", oData.CToS(strData) + " 23:59:59")
                    End If

                    .AddWithValue("@GERADEP", "S")
                    .AddWithValue("@EXTERNO", IIf(OnLineTextBox.Text = String.Empty, DBNull.Value, Trim(OnLineTextBox.Text)))
                    .AddWithValue("@FIXA", PromocaosnLabel.Text)

                    ' The check box maps to "S" or "N", never to NULL.
                    If MilhagemCheckBox.Checked Then
                        .AddWithValue("@MILHAGEN", "S")
                    Else
                        .AddWithValue("@MILHAGEN", "N")
                    End If

                    ' When drEmpresa is set, the store code and its DTA_FATURAMENTO come from that
                    ' row; without it the store is NULL and the current time formatted by DToST is
                    ' used.
                    If drEmpresa IsNot Nothing Then
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        .AddWithValue("@DTAALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    Else
                        .AddWithValue("@CODLOJA", DBNull.Value)
                        .AddWithValue("@DTAALTERACAO", oData.DToST(Date.Now, False))
                    End If

                    If sUser IsNot Nothing Then
                        .AddWithValue("@CODUSER", sUser)
                    Else
                        .AddWithValue("@CODUSER", DBNull.Value)
                    End If

                    ' If neither radio button is checked, SEXO is stored as NULL.
                    If MasculinoRadioButton.Checked Then
                        .AddWithValue("@SEXO", "M")
                    ElseIf FemininoRadioButton.Checked Then
                        .AddWithValue("@SEXO", "F")
                    Else
                        .AddWithValue("@SEXO", DBNull.Value)
                    End If

                    .AddWithValue("@CODPBM", DBNull.Value)
                    .AddWithValue("@FLGPBM", "N")
                    ' CODFABRICANTE is resolved from the carrier text box through GetCodTab with
                    ' the "TRANSPORTADOR" table name.
                    .AddWithValue("@CODFABRICANTE", TorneRia.Diversos.GetCodTab(TransportadorTextBox.Text, "TRANSPORTADOR", DBNull.Value))
                    .AddWithValue("@CODSUFRAMA", Trim(SuframaTextBox.Text))
                    ' Each combo text is split on " - ", and piece 1 is taken and trimmed; a blank
                    ' combo gives NULL. The same rule applies to risk and FLAGINDIEDEST.
                    .AddWithValue("@CODCONDICAOCLIENTE", If(ComboBoxCondicao.Text.Trim() <> "", objSTR.RetString(ComboBoxCondicao.Text, " - ", 1).Trim(), DirectCast(DBNull.Value, Object)))
                    .AddWithValue("@CODRISCOCLIENTE", If(ComboBoxRisco.Text.Trim() <> "", objSTR.RetString(ComboBoxRisco.Text, " - ", 1).Trim(), DirectCast(DBNull.Value, Object)))
                    .AddWithValue("@FLAGINDIEDEST", If(ComboBoxFlagindIEDest.Text.Trim() <> "", objSTR.RetString(ComboBoxFlagindIEDest.Text, " - ", 1).Trim(), DirectCast(DBNull.Value, Object)))

                Else
                    ' This branch keeps only the identification data typed by the user and fills
                    ' the rest with fixed values.
                    .AddWithValue("@CODIGO", CodigoTextBox.Text)
                    .AddWithValue("@NOMERAZAO", Trim(ClienteTextBox.Text).Replace("'", ""))
                    .AddWithValue("@CNPJCPF", IIf(Trim(CnpjCpfTextBox.Text) = String.Empty, DBNull.Value, Trim(CnpjCpfTextBox.Text)))
                    .AddWithValue("@NOMEFANTASIA", Trim(ClienteTextBox.Text).Replace("'", ""))
                    .AddWithValue("@CEP", DBNull.Value)
                    .AddWithValue("@ENDERECO", DBNull.Value)
                    .AddWithValue("@NUMERO", DBNull.Value)
                    .AddWithValue("@COMPL", DBNull.Value)
                    .AddWithValue("@BAIR", DBNull.Value)
                    .AddWithValue("@MUN", DBNull.Value)
                    .AddWithValue("@ESTADO", DBNull.Value)
                    .AddWithValue("@PA", sPais)
                    ' Here INCLUSAO is formatted with DToST, unlike the DToS call in the full
                    ' branch.
                    .AddWithValue("@INCLUSAO", oData.DToST(Date.Now, False))
                    .AddWithValue("@ESTADUAL", DBNull.Value)
                    .AddWithValue("@TIPODOCUMENTO", TorneRia.Diversos.GetCodTab(TipoDocumentoComboBox.Text, "DOCUMENTO", DBNull.Value))
                    .AddWithValue("@DOCUMENTO", IIf(DocumentoTextBox.Text = String.Empty, DBNull.Value, DocumentoTextBox.Text))
                    .AddWithValue("@GRUPO", DBNull.Value)
                    .AddWithValue("@SETOR", DBNull.Value)
                    ' STATUS "A" is the same value the full branch sends when BloqueadoCheckBox is
                    ' unchecked.
                    .AddWithValue("@TIPOCLIENTE", 1)
                    .AddWithValue("@STATUS", "A")
                    .AddWithValue("@VENCIMENTO", DBNull.Value)
                    .AddWithValue("@CARENCIA", DBNull.Value)
                    ' Decimal.Parse uses the current culture. Where the comma is the decimal
                    ' separator, "100,00" gives 100, but where it is a group separator it gives
                    ' 10000; "0,00" gives 0 either way.
                    .AddWithValue("@FATURA", Decimal.Parse("100,00"))
                    .AddWithValue("@DESC", Decimal.Parse("0,00"))
                    .AddWithValue("@TIPODESCONTO", DBNull.Value)
                    .AddWithValue("@TESTE", "S")
                    .AddWithValue("@PROMO", IIf(Trim(PromocaoTextBox.Text) <> String.Empty, Trim(PromocaoTextBox.Text), DBNull.Value))
                    .AddWithValue("@SOBREPOSICAODESCONTO", "N")
                    .AddWithValue("@JUROS", DBNull.Value)
                    .AddWithValue("@ENC", DBNull.Value)
                    .AddWithValue("@LIMITECREDITO", "N")
                    .AddWithValue("@VLRLIMITE", DBNull.Value)
                    .AddWithValue("@VALORCORRIGIDO", "N")
                    .AddWithValue("@DEBITOCUPOM", "N")
                    ' BACKUP is passed as the string "35", while the full branch passes the number
                    ' returned by Val.
                    .AddWithValue("@BACKUP", "35")
                    .AddWithValue("@RESPONSAVEL", DBNull.Value)
                    .AddWithValue("@COMISSAOVENDA", DBNull.Value)
                    .AddWithValue("@COMISSAOENTREGA", DBNull.Value)
                    .AddWithValue("@TICKETSIMPLIFICADO", "N")
                    .AddWithValue("@SEN", Trim(CodigoTextBox.Text))
                    .AddWithValue("@FONE", IIf(Trim(FoneTextBox.Text) = String.Empty, DBNull.Value, FoneTextBox.Text.Trim()))
                    .AddWithValue("@FAX", DBNull.Value)
                    .AddWithValue("@CELULAR", IIf(CelularTextBox.Text = String.Empty, DBNull.Value, CelularTextBox.Text))
                    ' The name is written "@DDD" here and "@ddd" in the full branch.
                    .AddWithValue("@DDD", DBNull.Value)
                    .AddWithValue("@NASC", DBNull.Value)
                    .AddWithValue("@GERADEP", "S")
                    .AddWithValue("@FIXA", PromocaosnLabel.Text)
                    .AddWithValue("@EXTERNO", DBNull.Value)
                    .AddWithValue("@MILHAGEN", "N")
                    .AddWithValue("@SEXO", DBNull.Value)

                    ' Store, date and user are resolved exactly as in the full branch.
                    If drEmpresa IsNot Nothing Then
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                        .AddWithValue("@DTAALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    Else
                        .AddWithValue("@CODLOJA", DBNull.Value)
                        .AddWithValue("@DTAALTERACAO", oData.DToST(Date.Now, False))
                    End If

                    If sUser IsNot Nothing Then
                        .AddWithValue("@CODUSER", sUser)
                    Else
                        .AddWithValue("@CODUSER", DBNull.Value)
                    End If

                    .AddWithValue("@CODPBM", DBNull.Value)
                    .AddWithValue("@FLGPBM", "N")
                    .AddWithValue("@CODFABRICANTE", DBNull.Value)
                    .AddWithValue("@CODSUFRAMA", DBNull.Value)
                    .AddWithValue("@CODCONDICAOCLIENTE", System.DBNull.Value)
                    .AddWithValue("@CODRISCOCLIENTE", System.DBNull.Value)
                    .AddWithValue("@FLAGINDIEDEST", System.DBNull.Value)

                End If

            End With

        Catch ex As Exception
            ' Only the message is carried over, prefixed with the method name, so callers get a
            ' plain Exception without the original type or stack.
            Throw New Exception("Sqlparameters: " + vbNewLine + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Prefixes "func" and parses the result as a FuncEnum member name. For example, "X" returns
    ''' FuncEnum.funcX if that member exists, and any failure returns funcNULL instead of throwing.
    ''' </summary>
    Private Function StrToEnumFunc(campoString As String) As FuncEnum
        Try
            campoString = "func" + campoString
            ' Enum.Parse without the ignoreCase argument is case-sensitive, so the suffix must
            ' match the member's case exactly.
            Return CType([Enum].Parse(GetType(FuncEnum), campoString), FuncEnum)
        Catch ex As Exception
            Return FuncEnum.funcNULL
        End Try
    End Function

    Private Sub TicketSimplificadoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles TicketSimplificadoCheckBox.CheckedChanged
        Try
            ' A checked box is shown in red and an unchecked one in black.
            If TicketSimplificadoCheckBox.Checked Then
                TicketSimplificadoCheckBox.ForeColor = Color.Red
            Else
                TicketSimplificadoCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer disables itself before the call, so the call runs once and a slow call cannot
        ' be re-entered by another tick.
        Timer1.Enabled = False
        Try
            objAUX.WinTop000(CInt(Me.Handle))
        Catch ex As Exception
            ' Re-enabled only on failure, so WinTop000 is retried on the next tick until it
            ' succeeds.
            Timer1.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Same red/black rule as the ticket check box, but without a Try block around it.
    ''' </summary>
    Private Sub ValorCorrigidoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ValorCorrigidoCheckBox.CheckedChanged
        If ValorCorrigidoCheckBox.Checked Then
            ValorCorrigidoCheckBox.ForeColor = Color.Red
        Else
            ValorCorrigidoCheckBox.ForeColor = Color.Black
        End If
    End Sub
End Class
