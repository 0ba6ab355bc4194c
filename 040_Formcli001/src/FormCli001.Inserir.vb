' Inserts a new client from the form, then a dependent and consumer pair for it. Every step reuses
' the shared command oComando: it clears the parameters, fills them, sets the connection and SQL,
' and runs it through _oAdo.GenericExecSqlNonQuery. Inserir chooses between two paths. The
' unidentified path takes the code and name typed on the form, plus an optional contact row. The
' identified path takes the name from sNomeIden and asks for the document through FormCgCpf unless
' bCgCpfBranco is set. Either path calls InserirDep only after the client insert succeeds. Lertela
' and Lertabela build matching snapshot strings of the form fields, and IsNull clears fields that
' show the literal "Null".
Imports System.Data.SqlClient
Imports Conexao
Imports FormTab001
Imports TorneRia.ComandoTxt
Imports TorneRia.Diversos
Imports FormDep001
Imports AlmeVik.Produto
Imports Auxiliares
Partial Public Class FormCli001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the insert for whichever registration mode applies, checking bIden first. Each database
    ''' step runs only if the one before it succeeded, and a failure is reported with a message box
    ''' instead of being thrown.
    ''' </summary>
    Private Sub Inserir()
        Dim oData As New Data
        Dim sSQL As String = String.Empty
        Dim sSqlA As String = String.Empty
        Dim odttabela As New DataTable

        Dim oNovoComando As GenericCommand = New GenericCommand

        Dim oSql2 As New String(String.Empty)

        Try
            'Verificando Tipo de Cadastro, se Identificado ou não
            If bIden = False AndAlso CodigoTextBox.Text <> String.Empty AndAlso ClienteTextBox.Text <> String.Empty Then

                ' The unidentified path needs both CodigoTextBox and ClienteTextBox filled. The
                ' connection is set before the command is built, and set again before it runs.
                oComando.Connection = GenericCommand.GenericConnection
                sSQL = Inserir_Cliente("C", False)
                ' Parameters are cleared before Sqlparameters(False) adds the client fields, so no
                ' values from an earlier command stay on the shared oComando.
                oComando.Parameters.Clear()
                Sqlparameters(False)
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sSQL

                If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    ' A contact row is written only when both the contact name and its type are
                    ' filled in. Otherwise the client is saved without one.
                    If ContatoTextBox.Text <> String.Empty And TipoContatoComboBox.Text <> String.Empty Then
                        ' Codigo_Contato queries by the client code so that the next contact
                        ' number can be read into odttabela before the contact insert.
                        sSQL = Codigo_Contato(CodigoTextBox.Text.Trim)
                        oComando.Parameters.Clear()
                        oComando.CommandText = sSQL
                        _oAdo.GenericReadSql(odttabela, oComando, "Cliente", Nothing, True)
                        sSQL = Inserir_Contato()
                        oComando.Parameters.Clear()
                        With oComando.Parameters
                            .AddWithValue("@CODCLI", CodigoTextBox.Text.Trim)
                            ' The contact number is the ns_contato of the first returned row. For
                            ' example, a row holding "3" gives 3, and an empty result gives 1. Val
                            ' turns non-numeric text into 0.
                            .AddWithValue("@nscont", If(odttabela.Rows.Count > 0, Val(odttabela.Rows(0).Item("ns_contato").ToString), Val("1")))
                            .AddWithValue("@NOMECONT", ContatoTextBox.Text)
                            .AddWithValue("@DESCRICAO", TipoContatoComboBox.Text)
                            .AddWithValue("TPCONT", GetCodTab(TipoContatoComboBox.Text, "CONTATO", DBNull.Value))
                        End With
                        oComando.Connection = GenericCommand.GenericConnection
                        oComando.CommandText = sSQL
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            ' After the contact is saved, bF4 is reset, and the code field is
                            ' locked so the saved client code cannot be edited.
                            If bF4 Then
                                bF4 = False
                            End If
                            CodigoTextBox.Enabled = False
                            ClienteTextBox.Focus()
                        Else
                            MessageBox.Show("Não Foi Possível Cadastrar Contato !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                    Else
                        ' With no contact to add, the code is locked as well, and Lertabela takes
                        ' a snapshot of the saved form into sTabela.
                        CodigoTextBox.Enabled = False
                        ClienteTextBox.Focus()
                        Lertabela() 'Carrega sTabela
                    End If
                    ' Errors from InserirDep are shown here instead of being rethrown, so the
                    ' client row stays and Me.Refresh still runs.
                    Try
                        InserirDep()
                    Catch ex As Exception
                        MessageBox.Show(Me, ex.Message, "Erro Inserir1", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    MessageBox.Show(Me, "Não Foi Possível Cadastrar Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Me.Refresh()

            ElseIf bIden AndAlso sNomeIden.ToString <> "" Then 'Bloco de identificação

                If bCgCpfBranco = False Then

                    ' The dialog is disposed by Using. If it returns an empty document, the method
                    ' leaves before anything is written.
                    Using oCgCpf As New FormCgCpf

                    oCgCpf.ShowDialog()
                    If oCgCpf._sCgCpf = String.Empty Then

                        Exit Sub

                    End If
                    ' The document returned by the dialog replaces the CNPJ/CPF field, so
                    ' Sqlparameters(True) and InserirDep both read it.
                    CnpjCpfTextBox.Text = oCgCpf._sCgCpf.Trim
                    End Using

                End If

                ' The shared parameters are cleared before Sqlparameters(True) fills the
                ' identified client fields.
                oComando.Parameters.Clear()

                sSQL = Inserir_Cliente("C", True)
                Sqlparameters(True)

                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sSQL

                ' In the identified path, InserirDep is called only when the client insert
                ' succeeds. A failure shows a message and stops.
                If Not _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    MessageBox.Show(Me, "Não Foi Possível Cadastrar Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    InserirDep()
                End If
            Else
                ' Reached when neither path applies, for example when bIden is False and the code
                ' or name is empty, or when bIden is True but sNomeIden is empty.
                MessageBox.Show(Me, "Informe Nome do Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

            ' Any exception is rethrown with "Inserir" put in front of its message, so the caller
            ' can tell which step failed.
            Throw New Exception("Inserir" & vbNewLine & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Writes two rows for the client that was just inserted. Inserir_Dependente("A") builds the
    ''' address row, and Inserir_Dependente("B") builds the consumer row, which runs only after "A"
    ''' succeeds. If "A" fails, "B" is skipped without a message.
    ''' </summary>
    Private Sub InserirDep()
        Try

            Dim sSQL As String = String.Empty
            Dim sSqlA As String = String.Empty
            Dim sCod As String = String.Empty
            ' sCod is passed to Checkcodmax and then used for both @CODCONS and @CODCONSREL in the
            ' two inserts.
            Checkcodmax(sCod)
            ' Nothing is written unless both the client code and name are filled in. This holds
            ' even on the identified path, where the name comes from sNomeIden.
            If CodigoTextBox.Text <> String.Empty And ClienteTextBox.Text <> String.Empty Then

                sSQL = Inserir_Dependente("A")
                oComando.Parameters.Clear()
                With oComando.Parameters
                    ' The two modes share the address fields. The unidentified mode also sends the
                    ' group, sector and scheduled date from the form, and its phone includes the
                    ' area code.
                    If bIden = False Then

                        .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                        .AddWithValue("@CODCONS", Trim(sCod))
                        .AddWithValue("@DTACAD", oData.DToST(DateTime.Now, False))
                        .AddWithValue("@ENDERECO", Trim(EnderecoTextBox.Text))
                        ' An empty number is sent as NULL. Otherwise Val reads the leading digits,
                        ' so "12A" becomes 12 and "ABC" becomes 0.
                        .AddWithValue("@NUMERO ", IIf(Trim(NumeroTextBox.Text) <> String.Empty, Val(Trim(NumeroTextBox.Text)), DBNull.Value))
                        .AddWithValue("@COMPL", Trim(ComplementoTextBox.Text))
                        .AddWithValue("@BAIR", Trim(BairroTextBox.Text))
                        .AddWithValue("@ESTADO", GetCodTab(EstadoComboBox.SelectedItem, "UF", DBNull.Value))
                        .AddWithValue("@MUN ", Trim(CidadeTextBox.Text))
                        ' An empty CEP is sent as NULL instead of an empty string.
                        .AddWithValue("@CEP ", IIf(Trim(CepTextBox.Text) <> String.Empty, Trim(CepTextBox.Text), DBNull.Value))
                        ' The area code and the number are joined with no separator, so "11" and
                        ' "5555-1234" give "115555-1234".
                        .AddWithValue("@FONE", Trim(DDDTextBox.Text & FoneTextBox.Text))
                        .AddWithValue("@CPF ", Trim(CnpjCpfTextBox.Text))
                        .AddWithValue("@GRUPO", GetCodTab(CStr(GrupoComboBox.SelectedItem), "GRUPO", DBNull.Value))
                        .AddWithValue("@SETOR ", GetCodTab(CStr(SetorComboBox.SelectedItem), "SETOR", DBNull.Value))
                        ' The date goes in only when the mask is completely filled. A partly typed
                        ' date is sent as NULL.
                        .AddWithValue("@DTAGEN", If(DataMaskedTextBox.MaskFull, CObj(oData.CToS(DataMaskedTextBox.Text)), DBNull.Value))
                        .AddWithValue("@TIPO", "teste")
                    Else

                        .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                        .AddWithValue("@CODCONS", Trim(sCod))
                        .AddWithValue("@DTACAD", oData.DToST(DateTime.Now, False))
                        .AddWithValue("@ENDERECO", Trim(EnderecoTextBox.Text))
                        .AddWithValue("@NUMERO ", IIf(Trim(NumeroTextBox.Text) <> String.Empty, Val(Trim(NumeroTextBox.Text)), DBNull.Value))
                        .AddWithValue("@COMPL", Trim(ComplementoTextBox.Text))
                        .AddWithValue("@BAIR", Trim(BairroTextBox.Text))
                        .AddWithValue("@ESTADO", GetCodTab(EstadoComboBox.SelectedItem, "UF", DBNull.Value))
                        .AddWithValue("@MUN ", Trim(CidadeTextBox.Text))
                        .AddWithValue("@CEP ", IIf(Trim(CepTextBox.Text) <> String.Empty, Trim(CepTextBox.Text), DBNull.Value))
                        ' In identified mode the area code is left out and hyphens are removed, so
                        ' "5555-1234" becomes "55551234".
                        .AddWithValue("@FONE", Trim(FoneTextBox.Text.Replace("-", "")))
                        .AddWithValue("@CPF ", Trim(CnpjCpfTextBox.Text))
                        ' Group, sector and scheduled date have no form input in identified mode,
                        ' so they are sent as NULL.
                        .AddWithValue("@GRUPO", DBNull.Value)
                        .AddWithValue("@SETOR ", DBNull.Value)
                        .AddWithValue("@DTAGEN", DBNull.Value)
                        .AddWithValue("@TIPO", "teste")
                    End If
                End With
                oComando.Connection = GenericCommand.GenericConnection
                oComando.CommandText = sSQL
                If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then

                    ' The consumer row is written only after the address row succeeds, and it uses
                    ' the same sCod.
                    sSQL = Inserir_Dependente("B")
                    oComando.Parameters.Clear()

                    With oComando.Parameters

                        If bIden = False Then
                            ' For an unidentified client, the consumer takes its name from the
                            ' form and links back through @DEPE to the client code.
                            .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                            .AddWithValue("@CODCONS ", Trim(sCod))
                            .AddWithValue("@CODCONSREL ", Trim(sCod))
                            .AddWithValue("@CONSUMIDOR ", Trim(ClienteTextBox.Text))
                            .AddWithValue("@TIPOCONSUMIDOR ", "X")

                            ' The limit is read in the current culture; empty or non-numeric
                            ' text (including one cleared by IsNull) is stored as zero.
                            .AddWithValue("@VLRLIMITE ", LerDecimal(LimiteMaskedTextBox.Text))
                            .AddWithValue("@OBSERVACAO ", DBNull.Value)
                            .AddWithValue("@BLOQUEIO ", "A")
                            ''Tabela cliente serve função de  ClasseCliente.codcli
                            .AddWithValue("@DEPE ", Trim(CodigoTextBox.Text))

                        Else

                            ' For an identified client, the consumer name comes from sNomeIden,
                            ' the limit starts at zero, and @DEPE is filled from ItemValue(0) of
                            ' the collection, whose first entry is @CODCLI.
                            .AddWithValue("@CODCLI", Trim(CodigoTextBox.Text))
                            .AddWithValue("@CODCONS ", Trim(sCod))
                            .AddWithValue("@CODCONSREL ", Trim(sCod))
                            .AddWithValue("@CONSUMIDOR ", sNomeIden)
                            .AddWithValue("@TIPOCONSUMIDOR ", "X")

                            .AddWithValue("@VLRLIMITE ", Decimal.Parse("0,00"))
                            .AddWithValue("@OBSERVACAO ", DBNull.Value)
                            .AddWithValue("@BLOQUEIO ", "A")
                            ''Tabela cliente serve função de  ClasseCliente.codcli
                            .AddWithValue("@DEPE ", oComando.Parameters.ItemValue(0).ToString())
                        End If

                    End With
                    oComando.Connection = GenericCommand.GenericConnection
                    oComando.CommandText = sSQL
                    ' A failed consumer insert shows a message and stops here. The address row
                    ' written before it stays in place.
                    If Not _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        MessageBox.Show("Não Foi Possivel Atualizar Cadastro !", "Cadastro")

                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception

            ' The exception is rethrown with "InserirDep" put in front of its message. Inserir's
            ' unidentified path catches it and shows it.
            Throw New Exception("InserirDep" & vbNewLine & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Clears any listed control whose text is exactly "Null" (case-sensitive), so the field reads
    ''' as empty to the checks and parsing that follow. For example, LimiteMaskedTextBox then gives
    ''' zero through LerDecimal. Any other text is left as it is.
    ''' </summary>
    Private Sub IsNull()
        If DiasBackupTextBox.Text = "Null" Then
            DiasBackupTextBox.Text = String.Empty
        End If
        If TipoDocumentoComboBox.Text = "Null" Then
            TipoDocumentoComboBox.Text = String.Empty
        End If
        If FaturaMaskedTextBox.Text = "Null" Then
            FaturaMaskedTextBox.Text = String.Empty
        End If
        If SetorComboBox.Text = "Null" Then
            SetorComboBox.Text = String.Empty
        End If
        If GrupoComboBox.Text = "Null" Then
            GrupoComboBox.Text = String.Empty
        End If
        If DiasdeCarenciaTextBox.Text = "Null" Then
            DiasdeCarenciaTextBox.Text = String.Empty
        End If
        If PromocaoTextBox.Text = "Null" Then
            PromocaoTextBox.Text = String.Empty
        End If
        If EncargosMaskedTextBox.Text = "Null" Then
            EncargosMaskedTextBox.Text = String.Empty
        End If
        If LimiteMaskedTextBox.Text = "Null" Then
            LimiteMaskedTextBox.Text = String.Empty
        End If
        If ResponsavelTextBox.Text = "Null" Then
            ResponsavelTextBox.Text = String.Empty
        End If
        If ComissaodevendaMaskedTextBox.Text = "Null" Then
            ComissaodevendaMaskedTextBox.Text = String.Empty
        End If
        If JurosdiaMaskedTextBox.Text = "Null" Then
            JurosdiaMaskedTextBox.Text = String.Empty
        End If
        If FoneTextBox.Text = "Null" Then
            FoneTextBox.Text = String.Empty
        End If
        If CepTextBox.Text = "Null" Then
            CepTextBox.Text = String.Empty
        End If
        If CelularTextBox.Text = "Null" Then
            CelularTextBox.Text = String.Empty
        End If
        If FaxTextBox.Text = "Null" Then
            FaxTextBox.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Builds sTela by joining the trimmed value of each form field in a fixed order. Booleans
    ''' become "True" or "False", and the literal "BRASIL" is always included. Comparing it with the
    ''' sTabela snapshot shows whether any field has changed.
    ''' </summary>
    Private Sub Lertela()
        Try
            ' The fields are joined without separators in the same order Lertabela uses. Any field
            ' added here must be added to Lertabela in the same place, or identical forms will
            ' produce different strings.
            sTela = Trim(BairroTextBox.Text) & Trim(BloqueadoCheckBox.Checked) & "BRASIL" & Trim(CelularTextBox.Text) &
                    Trim(CepTextBox.Text) & Trim(CidadeTextBox.Text) & Trim(ClienteTextBox.Text) & Trim(CnpjCpfTextBox.Text) &
                    Trim(CodigoTextBox.Text) & Trim(ContatoTextBox.Text) & Trim(ComissaodevendaMaskedTextBox.Text) &
                    Trim(ComissaodeEntregaMaskedTextBox.Text) & Trim(ComplementoTextBox.Text) & Trim(DataMaskedTextBox.Text) &
                    Trim(DDDTextBox.Text) & Trim(DebitonoCupomCheckBox.Checked) & Trim(DescontoMaskedTextBox.Text) &
                    Trim(DiasBackupTextBox.Text) & Trim(DiasdeCarenciaTextBox.Text) & Trim(DocumentoTextBox.Text) &
                    Trim(EnderecoTextBox.Text) & Trim(EstadoComboBox.Text) & Trim(EncargosMaskedTextBox.Text) &
                    Trim(FaturaMaskedTextBox.Text) & Trim(FaxTextBox.Text) & Trim(FoneTextBox.Text) & Trim(GrupoComboBox.Text) & Trim(InscricaoTextBox.Text) &
                    Trim(JurosdiaMaskedTextBox.Text) & Trim(LimitadorLabel.Text) & Trim(LimiteCreditoCheckBox.Checked) &
                    Trim(LimiteMaskedTextBox.Text) & Trim(MilhagemCheckBox.Checked) & Trim(NumeroTextBox.Text) &
                    Trim(OnLineTextBox.Text) & Trim(PromocaoDescricaoLabel.Text) & Trim(PromocaoTextBox.Text) &
                    Trim(PromocaosnLabel.Text) & Trim(ResponsavelTextBox.Text) & Trim(SetorComboBox.Text) &
                    Trim(SobreComboBox.Text) & Trim(SobrepoeLabel.Text) & Trim(TicketSimplificadoCheckBox.Checked) &
                    Trim(TipoClienteComboBox.Text) & Trim(TipoContatoComboBox.Text) & Trim(TipoDocumentoComboBox.Text) &
                    Trim(ValorCorrigidoCheckBox.Checked) & Trim(VencimentoMaskedTextBox.Text)

            ' The sex adds "F" or "M", or nothing when neither button is checked.
            If FemininoRadioButton.Checked Then
                sTela += "F"
            ElseIf MasculinoRadioButton.Checked Then
                sTela += "M"
            End If

            ' The transporter, SUFRAMA, condition, risk and IE indicator fields are appended last
            ' in both snapshots.
            sTela += TransportadorTextBox.Text.Trim
            sTela += SuframaTextBox.Text.Trim
            sTela += ComboBoxCondicao.Text.Trim & ComboBoxRisco.Text.Trim & ComboBoxFlagindIEDest.Text.Trim
        Catch ex As Exception
            Throw New Exception("LerTela" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds sTabela from the same fields, in the same order, as Lertela. After a save it records
    ''' the stored state that later sTela values are compared against.
    ''' </summary>
    Private Sub Lertabela()

        Try

            sTabela = Trim(BairroTextBox.Text) & Trim(BloqueadoCheckBox.Checked) & "BRASIL" & Trim(CelularTextBox.Text) & Trim(CepTextBox.Text) & Trim(CidadeTextBox.Text) & Trim(ClienteTextBox.Text) & Trim(CnpjCpfTextBox.Text) & Trim(CodigoTextBox.Text) & Trim(ContatoTextBox.Text) & Trim(ComissaodevendaMaskedTextBox.Text) & Trim(ComissaodeEntregaMaskedTextBox.Text) & Trim(ComplementoTextBox.Text) & Trim(DataMaskedTextBox.Text) & Trim(DDDTextBox.Text) & Trim(DebitonoCupomCheckBox.Checked) & Trim(DescontoMaskedTextBox.Text) & Trim(DiasBackupTextBox.Text) & Trim(DiasdeCarenciaTextBox.Text) & Trim(DocumentoTextBox.Text) & Trim(EnderecoTextBox.Text) & Trim(EstadoComboBox.Text) & Trim(EncargosMaskedTextBox.Text) & Trim(FaturaMaskedTextBox.Text) & Trim(FaxTextBox.Text) & Trim(FoneTextBox.Text) & Trim(GrupoComboBox.Text) & Trim(InscricaoTextBox.Text) & Trim(JurosdiaMaskedTextBox.Text) & Trim(LimitadorLabel.Text) & Trim(LimiteCreditoCheckBox.Checked) & Trim(LimiteMaskedTextBox.Text) & Trim(MilhagemCheckBox.Checked) & Trim(NumeroTextBox.Text) & Trim(OnLineTextBox.Text) & Trim(PromocaoDescricaoLabel.Text) & Trim(PromocaoTextBox.Text) & Trim(PromocaosnLabel.Text) & Trim(ResponsavelTextBox.Text) & Trim(SetorComboBox.Text) & Trim(SobreComboBox.Text) & Trim(SobrepoeLabel.Text) & Trim(TicketSimplificadoCheckBox.Checked) & Trim(TipoClienteComboBox.Text) & Trim(TipoContatoComboBox.Text) & Trim(TipoDocumentoComboBox.Text) & Trim(ValorCorrigidoCheckBox.Checked) & Trim(VencimentoMaskedTextBox.Text)

            If FemininoRadioButton.Checked Then
                sTabela += "F"
            ElseIf MasculinoRadioButton.Checked Then
                sTabela += "M"
            End If

            sTabela += TransportadorTextBox.Text.Trim
            sTabela += SuframaTextBox.Text.Trim
            sTabela += ComboBoxCondicao.Text.Trim & ComboBoxRisco.Text.Trim & ComboBoxFlagindIEDest.Text.Trim

        Catch ex As Exception
            Throw New Exception("LerTabela" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A checked box enables the limit field and turns the caption red. An unchecked box disables
    ''' the field and turns the caption black again, but whatever text is in the field is kept.
    ''' </summary>
    Private Sub LimiteCreditoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LimiteCreditoCheckBox.CheckedChanged
        If LimiteCreditoCheckBox.Checked Then
            LimiteCreditoCheckBox.ForeColor = Color.Red
            LimiteMaskedTextBox.Enabled = True
        Else
            LimiteCreditoCheckBox.ForeColor = Color.Black
            LimiteMaskedTextBox.Enabled = False
        End If

    End Sub

End Class
