' Loads and runs the prescription form, with the buyer, doctor and patient sections. On load it
' opens the local connection and reads the OnLine setting from Clien.ini. Unless that setting is
' "N", it also requires the remote connection. It then binds the UF, document type and issuing
' body combos, fills the buyer from _drDep or _drCliente, and builds the prescription list.
' Changing the selected prescription either clears every section for "NOVA" or, after an optional
' abandon prompt, clears and reloads them. _iReceitaAnterior, _bVoltandoReceita and _bVerifica
' coordinate that prompt. Imprimir writes the buyer block to a text file and either prints it
' through prtDoc or copies it to a configured output path.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports Conexao.ADOSeven
Imports Almevik
Imports Identificacao
Imports Auxiliares.Publicas

Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the last selection the change handler accepted, or -1 before the first one. It is
    ''' assigned back to IdReceitaComboBox.SelectedIndex when the user refuses to abandon the
    ''' current entry.
    ''' </summary>
    Private _iReceitaAnterior As Integer = -1
    ''' <summary>
    ''' True only while the change handler restores the previous index itself. The nested
    ''' SelectedIndexChanged event that assignment raises then returns at once instead of prompting
    ''' or reloading again.
    ''' </summary>
    Private _bVoltandoReceita As Boolean

    ''' <summary>
    ''' The steps run in a fixed order: local connection, online setting, optional remote
    ''' connection, combo binding, then the buyer defaults that depend on the bound combos. Both
    ''' connection failures close the form through Sair and leave at once. Any other exception is
    ''' only shown, so the form stays open with whatever was filled so far.
    ''' </summary>
    Private Sub FormReceita_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtorgaodoc As DataTable

        Dim objDsConsulta As New Object
        Dim online As String = "S"
        Dim bOnline As Boolean = False

        Try
            ' Set so that the first switch away from a loaded prescription asks for confirmation.
            _bVerifica = True

            ' The lookup combos below are all read through _oComandoLocal, so the form cannot work
            ' without it.
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
                Exit Sub
            End If

            ' The Windows directory is resolved only once. It is adjusted with "\" because the INI
            ' file name is appended to it directly on the next line.
            If sWinDir = String.Empty Then
                objAUX.GetWindowsDir(sWinDir, "")
            End If
            objAUX.AjeitaPath(sWinDir, "\")

            ' online starts as "S" and is handed to VarIni with section Geral and key OnLine. Only
            ' the exact value "N" skips the remote connection.
            objINI.VarIni("Geral", "OnLine", online, sWinDir & "Clien.ini", "RW")

            If online <> "N" Then

                ' Two flags are in play here. The retry prompt is decided by _bOnline, while the
                ' failure check below uses the returned bOnline. At most one retry happens, and
                ' only if the user answers Yes.
                bOnline = FuncoesClass.ConectarRemoto(_oComandoOn, _bOnline)

                If _bOnline = False Then
                    If MessageBox.Show(Me, "Não Foi Possível Conectar Base Online ." & vbCrLf & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        bOnline = FuncoesClass.ConectarRemoto(_oComandoOn, _bOnline)
                    End If

                End If

            End If

            ' With online mode on and no successful attempt, the form closes. With online "N",
            ' loading continues against the local base only.
            If online <> "N" AndAlso bOnline = False Then

                MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco de Dados.",
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair()
                Exit Sub
            End If

            ' The caption marks local mode. The online label changes only when _bOnline is True.
            If _bOnline = False Then
                Me.Text = "Identificação (Local)"
            Else
                onlineLabel.Text = "Online"
                onlineLabel.ForeColor = Color.Green
            End If

            ' The three UF combos must be filled before the company UF is assigned as their
            ' default, because SelectedValue can only match items that already exist.
            CarregaUf(UfCRComboBox)
            CarregaUf(UfCrEnderecoComboBox)
            CarregaUf(UFComboBox)

            If drEmpresa("UF").ToString() <> String.Empty Then

                UfCrEnderecoComboBox.SelectedValue = drEmpresa("UF").ToString()
                UFComboBox.SelectedValue = drEmpresa("UF").ToString()
                UfCRComboBox.SelectedValue = drEmpresa("UF").ToString()

            End If

            ' Each lookup reuses the shared local command by replacing CommandText, and uses a
            ' fresh DataTable so every combo keeps its own data source. A failed read or an empty
            ' result leaves that combo unbound.
            dtorgaodoc = New DataTable
            _oComandoLocal.CommandText = StringConexao.TipoDocumento()

            If _oAdo.GenericReadSql(dtorgaodoc, _oComandoLocal, "TB_TIPO_DOCUMENTO", Nothing, True) Then
                If dtorgaodoc.Rows.Count > 0 Then
                    With TipoDocComboBox
                        .DataSource = dtorgaodoc
                        .DisplayMember = "DSC_TIPO_DOCUMENTO"
                        .ValueMember = "COD_TIPO_DOCUMENTO"
                    End With
                End If
            End If

            ' The default document type is the row whose COD_TIPO_DOCUMENTO is "2".
            ' PreencheComprador uses the same code as its fallback.
            TipoDocComboBox.SelectedValue = 2.ToString()

            dtorgaodoc = New DataTable
            ' The Boolean argument picks the query variant. The True result feeds the doctor's
            ' council combo and the False result feeds the buyer's issuing body combo. Both
            ' display the code itself.
            _oComandoLocal.CommandText = ComandoClass.SelectOrigemDocumento(True)
            If _oAdo.GenericReadSql(dtorgaodoc, _oComandoLocal, "TB_ORIGEM_DOCUMENTO", Nothing, True) Then

                If dtorgaodoc.Rows.Count > 0 Then

                    With OrgaoCRComboBox
                        .DataSource = dtorgaodoc
                        .DisplayMember = "COD_ORIGEM_DOCUMENTO"
                        .ValueMember = "COD_ORIGEM_DOCUMENTO"
                    End With

                    OrgaoComboBox.SelectedValue = "2"

                End If
            End If

            dtorgaodoc = New DataTable
            _oComandoLocal.CommandText = ComandoClass.SelectOrigemDocumento(False)
            If _oAdo.GenericReadSql(dtorgaodoc, _oComandoLocal, "TB_ORIGEM_DOCUMENTO", Nothing, True) Then

                If dtorgaodoc.Rows.Count > 0 Then
                    With OrgaoComboBox
                        .DataSource = dtorgaodoc
                        .DisplayMember = "COD_ORIGEM_DOCUMENTO"
                        .ValueMember = "COD_ORIGEM_DOCUMENTO"
                    End With

                    ' The buyer's issuing body defaults to "SSP". PreencheComprador may replace it
                    ' according to the document type.
                    OrgaoComboBox.SelectedValue = "SSP"

                End If
            End If

            ' Index 0 requires these combos to already hold items when the form loads.
            SexoComboBox.SelectedIndex = 0
            UsoComboBox.SelectedIndex = 0

            ' PreencheComprador runs after the combos are bound so its SelectedValue assignments
            ' can find matching rows.
            PreencheComprador()
            ComboReceita()

            ' F5 is disabled when _dtPrdReceita holds no product rows.
            If _dtPrdReceita.Rows.Count = 0 Then
                F5Button.Enabled = False
            End If

            ' Focus goes to the prescription selector when it is shown, otherwise to the doctor's
            ' CR field.
            If IdReceitaComboBox.Visible = True Then
                IdReceitaComboBox.Focus()
                IdReceitaComboBox.Select()
            Else
                CRTextBox.Focus()
                CRTextBox.SelectAll()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormReceita_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' "NOVA" clears all three sections and disables F6. Any other item optionally confirms the
    ''' abandon, clears the sections, loads the chosen prescription and enables F6. Both paths
    ''' record the index as _iReceitaAnterior. A refused abandon leaves the handler before that, so
    ''' the earlier index stays recorded.
    ''' </summary>
    Private Sub IdReceitaComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdReceitaComboBox.SelectedIndexChanged

        Try
            If _bVoltandoReceita Then Exit Sub

            If IdReceitaComboBox.SelectedItem.ToString.ToUpper = "NOVA" Then

                LimpaComprador(True)
                LimpaMedico(True)
                LimpaPaciente()

                F6Button.Enabled = False

            Else

                ' _bVerifica decides whether switching away from the current entry must be
                ' confirmed. Answering No selects the previous item again without reloading its
                ' data.
                If IdReceitaComboBox.Items.Count > 0 AndAlso _bVerifica Then

                    If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        _bVoltandoReceita = True
                        IdReceitaComboBox.SelectedIndex = _iReceitaAnterior
                        _bVoltandoReceita = False

                        Exit Sub
                    End If

                End If

                ' Re-armed so the next switch asks again.
                _bVerifica = True

                ' Clearing before loading keeps values from the previous prescription out of
                ' fields the loaded one does not set.
                LimpaComprador(True)
                LimpaMedico(True)
                LimpaPaciente()

                ' The combo position is passed, not the item text.
                PreencheReceita(IdReceitaComboBox.SelectedIndex)

                F6Button.Enabled = True

            End If

            _iReceitaAnterior = IdReceitaComboBox.SelectedIndex

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IdReceitaComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The output target comes from key "Saida Impressora TICKETE" in section Atendimento of
    ''' 7SHOP.INI. An empty value prints the generated file through prtDoc. Any other value is used
    ''' as the destination path of a file copy. Printing errors are shown under "Erro Impressora"
    ''' and do not reach the outer handler.
    ''' </summary>
    Private Sub Imprimir()
        Dim Receita As StreamWriter = Nothing
        Dim bf As New System.Text.StringBuilder()
        Dim fs As FileStream
        Dim sxPortaImpr As String = New String(String.Empty)
        Dim ArquivoGerado As String = New String(String.Empty)
        Dim sLi As String = New String(String.Empty)
        Try

            sxPortaImpr = ""
            objINI.VarInis("Atendimento", "Saida Impressora TICKETE", sxPortaImpr, System.IO.Path.Combine(sWinDir, "7SHOP.INI"), "RW")

            ' The file lives in the current directory and is named after _sNroOrc. For example,
            ' _sNroOrc "123" gives "receita123.txt". Any existing copy is deleted first, so each
            ' print starts from an empty file.
            ArquivoGerado = CurDir() & "\receita" & _sNroOrc & ".txt"

            If File.Exists(ArquivoGerado) Then
                File.Delete(ArquivoGerado)
            End If

            fs = New FileStream(ArquivoGerado, FileMode.Create)
            ' Encoding.Default writes in the system ANSI code page. Accents are removed with
            ' SemAcento before writing.
            Receita = New StreamWriter(fs, System.Text.Encoding.Default)

            Select Case TipoDocComboBox.SelectedValue

                Case FormReceita.TipoDoc.Reg_Profissional
                Case FormReceita.TipoDoc.Inscrição_Estadual
                Case FormReceita.TipoDoc.Carteira_Identidade
                Case FormReceita.TipoDoc.Inscrição_Municipal
                Case FormReceita.TipoDoc.Cad_Pessoa_Física
                Case FormReceita.TipoDoc.Autorização_Trabalho
                Case FormReceita.TipoDoc.Certidão_Nascimento
                Case FormReceita.TipoDoc.CTPS
                Case FormReceita.TipoDoc.Certidão_Casamento
            End Select

            ' The buyer block is written only when the buyer name is filled in. Otherwise an
            ' empty file goes to the printer.
            If CompradorTextBox.Text.Trim <> String.Empty Then
                bf.AppendLine("Comprador: " & CompradorTextBox.Text.Trim)
                bf.AppendLine("Endereço: " & objSTR.PadR(EnderecoTextBox.Text.Trim.Trim & "," & NroTextBox.Text.Trim, 30, " "c))
                bf.AppendLine("Bairro: " & objSTR.PadR(BairroTextBox.Text.Trim, 30, " "c))
                bf.AppendLine("Cidade: " & objSTR.PadR(CidadeTextBox.Text.Trim, 30, " "c))
                bf.AppendLine("Documento: " & DocumentoTextBox.Text.Trim)
                bf.AppendLine("UF: " & Trim(UFComboBox.SelectedValue))
                bf.AppendLine("Tipo Documento: " & TipoDocComboBox.Text.Trim)
            End If

            Receita.Write(objSTR.SemAcento(bf.ToString))

            ' Closing the writer flushes the text and releases the file before it is read for
            ' printing or copied.
            Receita.Close()

            Try
                If sxPortaImpr = String.Empty Then

                    ' _ReadFileImprimir is opened on the generated file just before prtDoc.Print
                    ' and is closed in the Finally block below.
                    _ReadFileImprimir = New StreamReader(ArquivoGerado)
                    prtDoc.Print()

                Else
                    ' File.Copy is called without overwrite. Any exception it raises is shown as a
                    ' printer error.
                    File.Copy(ArquivoGerado, sxPortaImpr)
                End If
            Catch exi As InvalidPrinterException
                MessageBox.Show(Me, exi.Message, "Erro Impressora", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro Impressora", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The reader is closed whether printing succeeded or failed, so the file is not
                ' left open.
                If _ReadFileImprimir IsNot Nothing Then _ReadFileImprimir.Close()
            End Try

        Catch axc As Exception
            MessageBox.Show(Me, axc.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Address, phone, document and notification fields are always cleared. With btudo False, the
    ''' buyer name, issuing body, document type and prescription field are kept. The UF falls back
    ''' to the company UF only when that value is not empty; otherwise the current UF stays
    ''' selected.
    ''' </summary>
    Private Sub LimpaComprador(Optional btudo As Boolean = True)

        Try

            BairroTextBox.Text = String.Empty
            CepTextBox.Text = String.Empty
            CidadeTextBox.Text = String.Empty
            EnderecoTextBox.Text = String.Empty
            NroTextBox.Text = String.Empty
            TelefoneTextBox.Text = String.Empty
            DocumentoTextBox.Text = String.Empty
            NotificacaoTextBox.Text = String.Empty

            If drEmpresa("UF").ToString <> String.Empty Then
                UFComboBox.SelectedValue = drEmpresa("UF").ToString
            End If

            If btudo Then
                CompradorTextBox.Text = String.Empty
                OrgaoComboBox.SelectedIndex = -1
                TipoDocComboBox.SelectedValue = -1

                NotificacaoTextBox.Text = String.Empty
                PrescricaoMaskedTextBox.Text = String.Empty
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaComprador", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' bCrClear decides whether the CR number survives. All other doctor fields are always cleared.
    ''' Both UF combos go to their first item first, and the company UF then replaces that selection
    ''' only when it is not empty.
    ''' </summary>
    Private Sub LimpaMedico(ByVal bCrClear As Boolean)

        Try

            If bCrClear Then CRTextBox.Text = String.Empty

            OrgaoCRComboBox.SelectedIndex = 0
            NomeCRTextBox.Text = String.Empty
            CEPCRTextBox.Text = String.Empty
            EnderecoCrTextBox.Text = String.Empty
            CidadeCRTextBox.Text = String.Empty
            BairroCRTextBox.Text = String.Empty
            DDDCRTextBox.Text = String.Empty
            TelefoneCRTextBox.Text = String.Empty
            EspecialidadeTextBox.Text = String.Empty
            UfCrEnderecoComboBox.SelectedIndex = 0
            UfCRComboBox.SelectedIndex = 0

            If drEmpresa("UF").ToString <> String.Empty Then

                UfCrEnderecoComboBox.SelectedValue = drEmpresa("UF").ToString
                UfCRComboBox.SelectedValue = drEmpresa("UF").ToString

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaMedico", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The sex and use combos return to their first item rather than to no selection.
    ''' </summary>
    Private Sub LimpaPaciente()

        Try

            PacienteTextBox.Text = String.Empty
            CIDTextBox.Text = String.Empty
            IdadeTextBox.Text = String.Empty
            SexoComboBox.SelectedIndex = 0
            UsoComboBox.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaPaciente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Products are not removed from _dtPrdReceita. Every row whose IDE_RECEITA equals sIdeReceita
    ''' has that column blanked, which unlinks it from the prescription.
    ''' </summary>
    Private Sub LimpaProduto(ByVal sIdeReceita As String)

        Dim Row1 As DataRow
        Dim i As Integer

        Try

            If _dtPrdReceita.Rows.Count > 0 Then

                For i = 0 To _dtPrdReceita.Rows.Count - 1
                    Row1 = _dtPrdReceita.Rows(i)
                    If Row1("IDE_RECEITA") = sIdeReceita Then
                        Row1("IDE_RECEITA") = String.Empty
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The result is returned through the ByRef argument. A visible selector with a selected item
    ''' other than "NOVA" gives that item. Otherwise the result is the last row's IDE_RECEITA plus 1
    ''' (a last row holding 4 gives 5), or 1 when _dtReceita is empty. The last row is used, not the
    ''' largest value. On an exception, iIdeReceita keeps the caller's value.
    ''' </summary>
    Private Sub PegaIdeReceita(ByRef iIdeReceita As Integer)

        Dim iMd As Integer

        Try

            If IdReceitaComboBox.Visible AndAlso IdReceitaComboBox.SelectedItem.ToUpper <> "NOVA" Then

                iIdeReceita = IdReceitaComboBox.SelectedItem

            ElseIf _dtReceita.Rows.Count > 0 Then

                iMd = _dtReceita.Rows.Count - 1
                iIdeReceita = _dtReceita.Rows(iMd)("IDE_RECEITA") + 1

            Else

                iIdeReceita = 1

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaIdeReceita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' _drDep takes precedence over _drCliente. When both are Nothing, no field changes. The _drDep
    ''' row supplies NOME_CONSUMIDOR and CPF, while _drCliente supplies NOME_FANTASIA and either
    ''' CNPJ_CPF or NRO_DOCUMENTO.
    ''' </summary>
    Private Sub PreencheComprador()

        Try

            If Not _drDep Is Nothing Then

                With _drDep

                    EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)
                    NroTextBox.Text = Trim(.Item("NRO_IMOVEL").ToString)
                    BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)
                    CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)
                    TelefoneTextBox.Text = objSTR.PadL(Trim(.Item("NRO_FONE").ToString), 10, " "c)
                    CepTextBox.Text = Trim(.Item("NRO_CEP").ToString)

                    CompradorTextBox.Text = Trim(.Item("NOME_CONSUMIDOR"))
                    DocumentoTextBox.Text = Trim(.Item("CPF").ToString)
                    ' The company UF is passed as the alternative value for when the row's UF is
                    ' DBNull.
                    UFComboBox.SelectedValue = objAUX.GetValueDBNull(.Item("UF"), drEmpresa("UF"))


                    ' Type "3" is chosen only when the CPF is non-blank and passes ValidCGCPF;
                    ' otherwise type "2" is used. For example, a blank CPF gives "2".
                    If Not .Item("CPF").ToString.Trim = String.Empty AndAlso objAUX.ValidCGCPF(.Item("CPF").ToString.Trim) Then
                        TipoDocComboBox.SelectedValue = "3"
                    Else
                        TipoDocComboBox.SelectedValue = "2"
                    End If

                    ' The issuing body follows the chosen document type. Types without a Case keep
                    ' the issuing body selected before.
                    Select Case TipoDocComboBox.SelectedValue
                        Case FormReceita.TipoDoc.Carteira_Identidade
                            OrgaoComboBox.SelectedValue = "SSP"
                        Case FormReceita.TipoDoc.Cad_Pessoa_Física
                            OrgaoComboBox.SelectedValue = "SRF"
                        Case FormReceita.TipoDoc.CTPS
                            OrgaoComboBox.SelectedValue = "MT"
                        Case FormReceita.TipoDoc.Reg_Profissional
                            OrgaoComboBox.SelectedValue = "CRM"
                        Case FormReceita.TipoDoc.Passaporte
                            OrgaoComboBox.SelectedValue = "DPF"
                        Case FormReceita.TipoDoc.carteira_habilitacao
                            OrgaoComboBox.SelectedValue = "DIC"
                    End Select

                    ' The patient is copied from the buyer only when the patient field is empty
                    ' and enabled, so a name already typed is kept. Sex is set only when FLAG_SEXO
                    ' is neither DBNull nor blank.
                    If PacienteTextBox.Text.Trim = String.Empty AndAlso PacienteTextBox.Enabled = True Then
                        PacienteTextBox.Text = Trim(.Item("NOME_CONSUMIDOR"))
                        If .Item("FLAG_SEXO") IsNot DBNull.Value Then
                            If Trim(.Item("FLAG_SEXO")) <> String.Empty Then
                                SexoComboBox.SelectedValue = Trim(.Item("FLAG_SEXO"))
                            End If
                        End If
                    End If

                End With

            ElseIf Not _drCliente Is Nothing Then

                With _drCliente

                    EnderecoTextBox.Text = Trim(.Item("NOME_LOGRADOURO").ToString)
                    NroTextBox.Text = Trim(.Item("NRO_IMOVEL").ToString)
                    BairroTextBox.Text = Trim(.Item("BAIRRO").ToString)
                    CidadeTextBox.Text = Trim(.Item("MUNICIPIO").ToString)

                    CepTextBox.Text = Trim(.Item("NRO_CEP").ToString)

                    CompradorTextBox.Text = Trim(.Item("NOME_FANTASIA"))
                    UFComboBox.SelectedValue = objAUX.GetValueDBNull(.Item("UF"), drEmpresa("UF"))


                    ' A non-blank CNPJ_CPF becomes the document with type "3". A DBNull or blank
                    ' CNPJ_CPF falls back to NRO_DOCUMENTO with the row's COD_TIPO_DOCUMENTO, or
                    ' "2" when that is blank.
                    If .Item("CNPJ_CPF") IsNot DBNull.Value Then
                        If Trim(.Item("CNPJ_CPF")) <> String.Empty Then

                            DocumentoTextBox.Text = Trim(.Item("CNPJ_CPF").ToString)
                            TipoDocComboBox.SelectedValue = "3"
                        Else
                            DocumentoTextBox.Text = Trim(.Item("NRO_DOCUMENTO").ToString)
                            If Trim(.Item("COD_TIPO_DOCUMENTO").ToString) <> String.Empty Then
                                TipoDocComboBox.SelectedValue = Trim(.Item("COD_TIPO_DOCUMENTO").ToString)
                            Else
                                TipoDocComboBox.SelectedValue = "2"
                            End If

                        End If
                    Else
                        DocumentoTextBox.Text = Trim(.Item("NRO_DOCUMENTO").ToString)
                        If Trim(.Item("COD_TIPO_DOCUMENTO").ToString) <> String.Empty Then
                            TipoDocComboBox.SelectedValue = Trim(.Item("COD_TIPO_DOCUMENTO").ToString)
                        Else
                            TipoDocComboBox.SelectedValue = "2"
                        End If

                    End If

                    Select Case TipoDocComboBox.SelectedValue
                        Case FormReceita.TipoDoc.Carteira_Identidade
                            OrgaoComboBox.SelectedValue = "SSP"
                        Case FormReceita.TipoDoc.Cad_Pessoa_Física
                            OrgaoComboBox.SelectedValue = "SRF"
                        Case FormReceita.TipoDoc.CTPS
                            OrgaoComboBox.SelectedValue = "MT"
                        Case FormReceita.TipoDoc.Reg_Profissional
                            OrgaoComboBox.SelectedValue = "CRM"
                        Case FormReceita.TipoDoc.Passaporte
                            OrgaoComboBox.SelectedValue = "DPF"
                        Case FormReceita.TipoDoc.carteira_habilitacao
                            OrgaoComboBox.SelectedValue = "DIC"
                    End Select


                    ' The phone is padded to 10 characters and then trimmed, so the padding is
                    ' removed again. For example, "1234" ends up as "1234" here but as "
                    ' 1234" in the _drDep branch.
                    TelefoneTextBox.Text = objSTR.PadL(Trim(.Item("NRO_FONE").ToString), 10, " "c).Trim

                    If PacienteTextBox.Text.Trim = String.Empty AndAlso PacienteTextBox.Enabled = True Then

                        PacienteTextBox.Text = Trim(.Item("NOME_FANTASIA"))

                        If .Item("FLAG_SEXO") IsNot DBNull.Value Then

                            If Trim(.Item("FLAG_SEXO")) <> String.Empty Then
                                SexoComboBox.SelectedValue = Trim(.Item("FLAG_SEXO"))
                            End If
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheComprador", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
