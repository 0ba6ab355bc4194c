' Collects prescription data from the form into an in-memory table, saves prescriber and buyer
' records to the database, and prints a buyer label. AlimentaReceita adds or updates rows in
' _dtReceita, keyed by the IDE_RECEITA that PegaIdeReceita supplies, and creates the table layout
' through DesenhaReceita when the table is empty. ComboReceita then lists those IDs plus a "Nova"
' entry, which decides whether the next save updates a row or appends one. AtualizaCRM and
' AtualizaComprador run commands through the shared _oAdo helper and return False after showing a
' message when a write fails. Etiqueta builds its label from the dependent, then the client, then
' the typed patient fields; it rethrows errors, while the other methods show them in a message
' box.
Imports Auxiliares
Imports System.Windows.Forms

Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

Imports System.Data.SqlClient
Imports ClassPrint


Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region
#Region "Metodos"

    ''' <summary>
    ''' Copies the form fields into _dtReceita. When the receipt selector is visible and a numbered
    ''' receipt is selected, the matching row is overwritten. Otherwise a new row is appended that
    ''' carries the iIdeReceita value from PegaIdeReceita.
    ''' </summary>
    Private Sub AlimentaReceita()

        ' All four values start empty, so an unmatched combo text or a missing client or dependent
        ' row stores an empty string.
        Dim cSexo, cProLongado, cCodCliente, cCodDependente As New String(String.Empty)
        Dim iIdeReceita As Integer

        Try
            ' An empty table is replaced by a fresh one with the expected columns, even if the old
            ' table already had columns but no rows.
            If _dtReceita.Rows.Count = 0 Then
                _dtReceita = DesenhaReceita()
            End If

            ' iIdeReceita is filled by reference and serves both as the lookup key for an update
            ' and as the ID of an appended row.
            PegaIdeReceita(iIdeReceita)

            ' The comparison is done in upper case, so "Feminino" maps to "F" and "Masculino" to
            ' "M". A null SelectedItem throws here and is reported by the Catch below.
            If SexoComboBox.SelectedItem.ToString.ToUpper = "FEMININO" Then
                cSexo = "F"
            ElseIf SexoComboBox.SelectedItem.ToString.ToUpper = "MASCULINO" Then
                cSexo = "M"
            End If

            ' Prolonged use maps "NÃO" to "N" and "SIM" to "S". Any other text leaves the flag
            ' empty.
            If UsoComboBox.SelectedItem.ToString.ToUpper = "NÃO" Then
                cProLongado = "N"
            ElseIf UsoComboBox.SelectedItem.ToString.ToUpper = "SIM" Then
                cProLongado = "S"
            End If

            If _drCliente IsNot Nothing Then
                cCodCliente = _drCliente("COD_CLIENTE")
            End If

            If _drDep IsNot Nothing Then
                cCodDependente = _drDep("COD_DEPENDENTE")
            End If

            ' "Nova" is the last item that ComboReceita adds. Choosing it, or having the selector
            ' hidden because no receipts exist yet, takes the append branch. AndAlso skips reading
            ' SelectedItem while the combo is hidden.
            If IdReceitaComboBox.Visible AndAlso IdReceitaComboBox.SelectedItem.ToUpper <> "NOVA" Then

                For iCont As Integer = 0 To _dtReceita.Rows.Count - 1
                    With _dtReceita.Rows(iCont)
                        ' Only the first row whose IDE_RECEITA equals iIdeReceita is changed, and
                        ' Exit For ends the scan there. If no row matches, nothing is written.
                        If .Item("IDE_RECEITA") = iIdeReceita Then

                            .Item("NRO_CRM") = Trim(CRTextBox.Text)
                            .Item("DTA_RECEITA") = _oData.CToS(PrescricaoMaskedTextBox.Text)
                            .Item("COD_CID") = Trim(CIDTextBox.Text)
                            .Item("COD_TIPO_DOCUMENTO") = TipoDocComboBox.SelectedValue
                            .Item("COD_ORGAO") = OrgaoComboBox.SelectedValue
                            .Item("DSC_COMPRADOR") = Trim(CompradorTextBox.Text)
                            .Item("NRO_DOCUMENTO") = Trim(DocumentoTextBox.Text)
                            .Item("COD_UF") = Trim(UFComboBox.SelectedValue)
                            .Item("NRO_IDADE") = Trim(IdadeTextBox.Text)
                            .Item("FLG_SEXO") = cSexo
                            .Item("FLG_PROLONGADO") = cProLongado
                            .Item("DSC_PACIENTE") = Trim(PacienteTextBox.Text)
                            .Item("DSC_NOTIFICACAO") = Trim(NotificacaoTextBox.Text)
                            .Item("COD_CLIENTE") = cCodCliente
                            .Item("COD_DEPENDENTE") = cCodDependente

                            .Item("NRO_CEP") = Trim(CepTextBox.Text)
                            .Item("NOME_LOGRADOURO") = Trim(EnderecoTextBox.Text)
                            .Item("NRO_IMOVEL") = Trim(NroTextBox.Text)
                            .Item("BAIRRO") = Trim(BairroTextBox.Text)
                            .Item("MUNICIPIO") = Trim(CidadeTextBox.Text)
                            .Item("NRO_FONE") = Trim(TelefoneTextBox.Text)
                            .Item("DSC_OBSERVACAO") = Trim(ObsTextBox.Text)
                            Exit For
                        End If
                    End With
                Next
            Else
                ' Values are matched to columns by position, so this order must follow
                ' DesenhaReceita. IDE_RECEITA is the 14th value, and the address fields come after
                ' COD_DEPENDENTE. Changing one list without the other shifts data into the wrong
                ' columns.
                _dtReceita.Rows.Add(New Object() {Trim(CRTextBox.Text), _
                                                _oData.CToS(PrescricaoMaskedTextBox.Text), _
                                                Trim(CIDTextBox.Text), _
                                                TipoDocComboBox.SelectedValue, _
                                                OrgaoComboBox.SelectedValue, _
                                                Trim(CompradorTextBox.Text), _
                                                Trim(DocumentoTextBox.Text), _
                                                Trim(UFComboBox.SelectedValue), _
                                                Trim(IdadeTextBox.Text), _
                                                cSexo, _
                                                cProLongado, _
                                                Trim(PacienteTextBox.Text), _
                                                Trim(NotificacaoTextBox.Text), _
                                                iIdeReceita, _
                                                cCodCliente, _
                                                cCodDependente, _
                                                Trim(CepTextBox.Text), _
                                                Trim(EnderecoTextBox.Text), _
                                                Trim(NroTextBox.Text), _
                                                Trim(BairroTextBox.Text), _
                                                Trim(CidadeTextBox.Text), _
                                                Trim(TelefoneTextBox.Text), _
                                                Trim(ObsTextBox.Text)})

            End If

        Catch ex As Exception
            ' Assignments made before a failure remain, so an updated row can end up only partly
            ' changed.
            MessageBox.Show(Me, ex.Message, "Erro AlimentaReceita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the prescriber typed into the CR fields. If SelectCR finds a record, an update is
    ''' prepared, keyed by its COD_FABRICANTE. If not, an insert is prepared with sCodigo, which is
    ''' taken from SelectCodigoCR when empty and can be edited by the user when the company flag is
    ''' "U". sCodigo is ByRef, so the chosen code goes back to the caller.
    ''' </summary>
    Private Function AtualizaCRM(ByVal oComando As GenericCommand, ByRef sCodigo As String) As Boolean
        Dim dtTabelaPreco As New DataTable
        Try
            ' The result starts as True. The Exit Function after the code dialog therefore returns
            ' True without having written anything.
            AtualizaCRM = True

            oComando.CommandText = ComandoClass.SelectCR(Trim(CRTextBox.Text))

            ' A record counts as found only when the read succeeds and returns at least one row.
            ' COD_FABRICANTE from row 0 becomes the update key.
            If _oAdo.GenericReadSql(dtTabelaPreco, oComando, "TB_FABRICANTE") AndAlso dtTabelaPreco.Rows.Count > 0 Then
                ' The parameters are cleared before the key is added. The field parameters shared
                ' by both branches are appended after the If block.
                oComando.Parameters.Clear()
                oComando.Parameters.AddWithValue("@CODFABRICANTE", dtTabelaPreco.Rows(0)("COD_FABRICANTE"))

                oComando.CommandText = ComandoClass.UpdateCR()

            Else

                'codigo do Cr nicao cadastrado novo

                If sCodigo = String.Empty Then

                    oComando.CommandText = ComandoClass.SelectCodigoCR

                    If _oAdo.GenericReadSql(dtTabelaPreco, oComando, "TB_FORNECEDOR") AndAlso dtTabelaPreco.Rows.Count > 0 Then
                        sCodigo = Trim(objSTR.PadL(dtTabelaPreco.Rows(0)("CODIGO"), 7, " "))
                    End If

                    'Cod_Interno
                    If drEmpresa("FLG_CODIGO_FORNECEDOR").ToString = "U" Then
                        'Manual

                        Dim f As New FormCodigo
                        f._sTipo = "F"
                        f.CodigoTextBox.Text = sCodigo
                        ' The dialog opens with the suggested code. Whatever text it holds
                        ' afterwards replaces sCodigo, and when _bClose is set the method exits at
                        ' once.
                        f.ShowDialog(Me)

                        sCodigo = Trim(f.CodigoTextBox.Text)
                        If f._bClose Then
                            Exit Function
                        End If
                    End If

                End If

                ' If neither the lookup nor the dialog produced a code, the insert is refused and
                ' False is returned.
                If sCodigo <> String.Empty Then

                    oComando.CommandText = ComandoClass.InsertCR

                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODFABRICANTE", sCodigo.Trim)

                    ' The same insert text and code are also set on _oComandoLocal, but only
                    ' oComando receives the field parameters and is executed in this method.
                    _oComandoLocal.CommandText = ComandoClass.InsertCR

                    _oComandoLocal.Parameters.Clear()
                    _oComandoLocal.Parameters.AddWithValue("@CODFABRICANTE", sCodigo.Trim)
                Else
                    MessageBox.Show(Me, "Erro ou Grava Médico", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

            ' These parameters are appended to whichever command was prepared, so the update and
            ' insert statements share these names.
            With oComando.Parameters
                .AddWithValue("@CODINTERNO", Trim(CRTextBox.Text))
                .AddWithValue("@DSCBAIRRO", Trim(BairroCRTextBox.Text))
                .AddWithValue("@DSCESPECIALISTA", Trim(EspecialidadeTextBox.Text))
                .AddWithValue("@DSCENDERECO", Trim(EnderecoCrTextBox.Text))
                .AddWithValue("@DSCFANTASIA", Trim(NomeCRTextBox.Text))
                .AddWithValue("@DSCMUNICIPIO", Trim(CidadeCRTextBox.Text))
                ' The single name box fills both the trade name and the corporate name.
                .AddWithValue("@DSCRAZAO", Trim(NomeCRTextBox.Text))
                .AddWithValue("@CODORGAO", Trim(OrgaoCRComboBox.SelectedValue))
                .AddWithValue("@CODORGAOUF", Trim(UfCRComboBox.SelectedValue))
                .AddWithValue("@NROCEP", Trim(CEPCRTextBox.Text))
                .AddWithValue("@DDDTELEFONE", Trim(DDDCRTextBox.Text))
                .AddWithValue("@NROTELEFONE", Trim(TelefoneCRTextBox.Text))
                .AddWithValue("@UF", Trim(UfCrEnderecoComboBox.SelectedValue))
            End With

            ' The command runs once. If it fails, the result becomes False and the user sees a
            ' message.
            If Not _oAdo.GenericExecSqlNonQuery(oComando, False, False, True, True) Then
                AtualizaCRM = False
                MessageBox.Show(Me, "Erro ou Grava Médico", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaCRM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the buyer's details back to the loaded client record, but only while the address
    ''' fields are enabled (see CamposComprador). Without a _drCliente this method sets no command
    ''' text, so the check below uses whatever _oComandoOn already holds.
    ''' </summary>
    Private Function AtualizaComprador() As Boolean
        Try
            AtualizaComprador = True
            If EnderecoTextBox.Enabled = True Then
                '//Valida CGC ou CPF
                Dim sCNPJ_CPF As String = Trim(DocumentoTextBox.Text).Replace(".", "").Replace("/", "").Replace("-", "")
                If Not objAUX.ValidCGCPF(sCNPJ_CPF) Then sCNPJ_CPF = String.Empty
                If _drCliente IsNot Nothing Then
                    'atualiza
                    _oComandoOn.CommandText = ComandoClass.UpdateCliente(String.Empty)
                    With _oComandoOn.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        .AddWithValue("@CODCLIENTE", _drCliente("COD_CLIENTE"))
                        .AddWithValue("@RAZAOSOCIAL", Trim(CompradorTextBox.Text))
                        .AddWithValue("@NOMEFANTASIA", Trim(CompradorTextBox.Text))
                        .AddWithValue("@BAIRRO", Trim(BairroTextBox.Text))
                        .AddWithValue("@MUNICIPIO", Trim(CidadeTextBox.Text))
                        .AddWithValue("@NOMELOGRADOURO", Trim(EnderecoTextBox.Text))
                        .AddWithValue("@NROIMOVEL", Trim(NroTextBox.Text))
                        .AddWithValue("@NROCEP", Trim(CepTextBox.Text))
                        .AddWithValue("@NROFONE", Trim(TelefoneTextBox.Text))
                        .AddWithValue("@NRODOCUMENTO", Trim(DocumentoTextBox.Text))
                        ' When no document type is selected, DBNull is sent instead of a value.
                        .AddWithValue("@CODTIPODOCUMENTO", IIf(TipoDocComboBox.SelectedValue Is Nothing, DBNull.Value, Trim(TipoDocComboBox.SelectedValue)))
                    End With
                End If

                ' The command runs only when it has text. A failed write sets the result to False
                ' and shows a message.
                If _oComandoOn.CommandText <> String.Empty Then
                    If Not _oAdo.GenericExecSqlNonQuery(_oComandoOn, False, False, True, True) Then
                        AtualizaComprador = False
                        MessageBox.Show(Me, "Erro ou Atualizar Comprador .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaComprador", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the buyer address inputs as a group. AtualizaComprador reads
    ''' EnderecoTextBox.Enabled to decide whether to save, so this switch also controls whether the
    ''' buyer update happens.
    ''' </summary>
    Private Sub CamposComprador(ByVal bAtiva As Boolean)
        Try

            BairroTextBox.Enabled = bAtiva
            CidadeTextBox.Enabled = bAtiva
            CepTextBox.Enabled = bAtiva
            EnderecoTextBox.Enabled = bAtiva
            NroTextBox.Enabled = bAtiva
            TelefoneTextBox.Enabled = bAtiva
            UFComboBox.Enabled = bAtiva

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CamposComprador", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the given combo to the state list read through _oComandoLocal. The combo shows DSC_UF
    ''' and returns UF as SelectedValue, which the save methods read. If the read fails or returns
    ''' no rows, the combo keeps its previous binding.
    ''' </summary>
    Private Sub CarregaUf(ByVal cbUf As ComboBox)
        Dim dtTabelaPreco As New DataTable
        Try
            _oComandoLocal.CommandText = StringConexao.UnidadesFederecao
            If _oAdo.GenericReadSql(dtTabelaPreco, _oComandoLocal, "UF") AndAlso dtTabelaPreco.Rows.Count > 0 Then
                cbUf.DataSource = dtTabelaPreco
                cbUf.DisplayMember = "DSC_UF"
                cbUf.ValueMember = "UF"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaUf", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the receipt selector from _dtReceita: one item per IDE_RECEITA in row order, then
    ''' "Nova". For example, two rows give three items, with "Nova" at index 2. With no rows, the
    ''' selector is hidden and F6Button is disabled.
    ''' </summary>
    Private Sub ComboReceita()
        Try

            IdReceitaComboBox.Items.Clear()

            If _dtReceita.Rows.Count > 0 Then

                For iCont As Integer = 0 To _dtReceita.Rows.Count - 1
                    IdReceitaComboBox.Items.Add(_dtReceita.Rows(iCont)("IDE_RECEITA"))
                Next

                IdReceitaComboBox.Items.Add("Nova")
                IdReceitaComboBox.Visible = True
                F6Button.Enabled = True

                ' When _iSel is -1, the last item ("Nova") is selected, so the next save appends a
                ' row. A _iSel at or beyond the item count throws and is reported by the Catch.
                If _iSel > -1 Then
                    _bVerifica = False
                    IdReceitaComboBox.SelectedIndex = _iSel
                Else
                    IdReceitaComboBox.SelectedIndex = IdReceitaComboBox.Items.Count - 1
                End If

            Else
                IdReceitaComboBox.Visible = False
                F6Button.Enabled = False

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ComboReceita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty table whose untyped columns define the layout that AlimentaReceita fills by
    ''' position. If an error occurs, a table with no columns is returned instead.
    ''' </summary>
    Private Function DesenhaReceita() As DataTable
        Try

            DesenhaReceita = New DataTable

            With DesenhaReceita

                .Columns.Add("NRO_CRM")
                .Columns.Add("DTA_RECEITA")
                .Columns.Add("COD_CID")
                .Columns.Add("COD_TIPO_DOCUMENTO")
                .Columns.Add("COD_ORGAO")
                .Columns.Add("DSC_COMPRADOR")
                .Columns.Add("NRO_DOCUMENTO")
                .Columns.Add("COD_UF")
                .Columns.Add("NRO_IDADE")
                .Columns.Add("FLG_SEXO")
                .Columns.Add("FLG_PROLONGADO")
                .Columns.Add("DSC_PACIENTE")
                .Columns.Add("DSC_NOTIFICACAO")

                .Columns.Add("IDE_RECEITA")
                .Columns.Add("COD_CLIENTE")
                .Columns.Add("COD_DEPENDENTE")

                .Columns.Add("NRO_CEP")
                .Columns.Add("NOME_LOGRADOURO")
                .Columns.Add("NRO_IMOVEL")
                .Columns.Add("BAIRRO")
                .Columns.Add("MUNICIPIO")
                .Columns.Add("NRO_FONE")
                .Columns.Add("DSC_OBSERVACAO")
            End With


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DesenhaReceita", MessageBoxButtons.OK, MessageBoxIcon.Error)
            DesenhaReceita = New DataTable
        End Try
    End Function

    ''' <summary>
    ''' Builds at most one label row and sends it to Ppla_Sem_Barra with "047" on the local server
    ''' connection. The data comes from the dependent, else the client, else the typed patient when
    ''' the name box is not blank. If no source applies, a message is shown instead. Errors are
    ''' rethrown with a prefix, so the caller must handle them.
    ''' </summary>
    Private Sub Etiqueta()
        Dim dtTemp As New DataTable
        Dim oPrint As New ImpLayLbl
        Dim Linha As New String(String.Empty)

        Try

            dtTemp.Columns.Add("DSC_COMPRADOR")
            dtTemp.Columns.Add("DSC_ENDERECO")
            dtTemp.Columns.Add("DSC_COMPLEMENTO")
            dtTemp.Columns.Add("DSC_DOCUMENTO")
            dtTemp.Columns.Add("UF")
            dtTemp.Columns.Add("DSC_TIPO")
            dtTemp.Columns.Add("QTD")
            ' QTD is typed Integer, and each branch below sets it to 1.
            dtTemp.Columns("QTD").DataType = GetType(Integer)

            Select Case TipoDocComboBox.SelectedValue

                Case TipoDoc.Reg_Profissional
                Case TipoDoc.Inscrição_Estadual
                Case TipoDoc.Carteira_Identidade
                Case TipoDoc.Inscrição_Municipal
                Case TipoDoc.Cad_Pessoa_Física

                Case TipoDoc.Autorização_Trabalho
                Case TipoDoc.Certidão_Nascimento
                Case TipoDoc.CTPS
                Case TipoDoc.Certidão_Casamento

            End Select

            If _drDep IsNot Nothing Then

                With _drDep
                    ' For a dependent, the street is padded to 30 characters by objSTR.PadR and
                    ' the number is appended directly. Neighbourhood and city are each padded to
                    ' 20 characters.
                    dtTemp.Rows.Add(New Object() {Trim(.Item("NOME_CONSUMIDOR")), _
                                      objSTR.PadR(Trim(.Item("NOME_LOGRADOURO").ToString), 30, " ") + Trim(.Item("NRO_IMOVEL").ToString), _
                                      objSTR.PadR(Trim(.Item("BAIRRO").ToString), 20, " ") + objSTR.PadR(Trim(.Item("MUNICIPIO").ToString), 20, " "), _
                                      Trim(.Item("CPF").ToString), _
                                      Trim(.Item("UF").ToString), _
                                      TipoDocComboBox.Text.Trim, _
                                      1})
                End With
            ElseIf _drCliente IsNot Nothing Then

                With _drCliente
                    ' Unlike the dependent layout, the padded street is trimmed before a comma and
                    ' the number are added, and a space separates neighbourhood from city. The
                    ' typed-patient branch uses the same layout.
                    dtTemp.Rows.Add(New Object() {Trim(.Item("NOME_FANTASIA")), _
                     objSTR.PadR(Trim(.Item("NOME_LOGRADOURO").ToString), 30, " ").Trim + "," + Trim(.Item("NRO_IMOVEL").ToString), _
                     objSTR.PadR(Trim(.Item("BAIRRO").ToString), 20, " ") + " " + objSTR.PadR(Trim(.Item("MUNICIPIO").ToString), 20, " "), _
                     Trim(.Item("CNPJ_CPF").ToString), _
                     Trim(.Item("UF").ToString), _
                     TipoDocComboBox.Text.Trim, _
                     1})
                End With

            ElseIf PacienteTextBox.Text.Trim <> String.Empty Then
                dtTemp.Rows.Add(New Object() {PacienteTextBox.Text.Trim, _
                     objSTR.PadR(EnderecoTextBox.Text.Trim, 30, " ").Trim + "," + NroTextBox.Text.Trim, _
                     objSTR.PadR(BairroTextBox.Text.Trim, 20, " ") + " " + objSTR.PadR(CidadeTextBox.Text.Trim, 20, " "), _
                     DocumentoTextBox.Text.Trim, _
                     Trim(UFComboBox.SelectedValue), _
                     TipoDocComboBox.Text.Trim, _
                     1})

            End If


            ' Printing happens only when one of the three sources supplied a row.
            If dtTemp.Rows.Count > 0 Then
                oPrint.Ppla_Sem_Barra(Me, dtTemp, "047", Auxiliares.Auxiliar.TipoConexao.LocalServer)
            Else
                MessageBox.Show(Me, "Não Existe Informação de Comprador Para Geração de Etiqueta!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' The original message is kept after the "Erro Etiqueta" prefix and a line break.
            Throw New Exception("Erro Etiqueta" + vbNewLine + ex.Message)
        End Try


    End Sub

#End Region
End Class
