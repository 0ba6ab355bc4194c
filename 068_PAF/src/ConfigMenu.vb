' Edits and saves the fiscal-printer (ECF) and PAF identification for one terminal, plus the SEFAZ
' certificate settings kept in an INI file. On load the form connects, reads the terminal's saved
' row and the INI values, and records a snapshot of every field in _sTabela. F5 reloads the fields
' from the printer and resets the INI fields, F12 saves to the database and INI, and F9 closes the
' form. VerTela rebuilds the snapshot, so F9 and F12 can tell whether anything changed since the
' last load or save. Printer queries report problems through the shared _sbErro buffer, which each
' step reads and then clears.
Imports System.IO
Imports System.Text
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Almevik
Imports ImpressoraFiscal
Imports ImpressoraFiscal.Fiscal

Public Class ConfigMenu
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Row for this store and terminal returned by ClassComando.DadosPaf, kept after CarregaDados
    ''' finds one.
    ''' </summary>
    Private _drDados As DataRow
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' Terminal number and type are set by the caller before the form loads, and are passed to the
    ''' fiscal routines and to the database commands.
    ''' </summary>
    Public _sNroTerminal As String = ""
    Public _sDscTerminal As String = ""
    Public _sTipo As String = ""
    ''' <summary>
    ''' Snapshot of all fields taken after the last load or successful save, compared with _sTela to
    ''' detect unsaved edits.
    ''' </summary>
    Public _sTabela As String = ""
    ''' <summary>
    ''' Snapshot of the fields as they are now, rebuilt by VerTela on each F9 or F12.
    ''' </summary>
    Public _sTela As String = ""
    ''' <summary>
    ''' INI path and section for the SEFAZ settings, filled in ConfigMenu_Load before any DadosIni
    ''' call.
    ''' </summary>
    Public _sFileINI As String = ""
    Public _sSecao As String = ""
    ''' <summary>
    ''' When True, F1 shows the shortcut help.
    ''' </summary>
    Public _bMaster As Boolean = False

    ''' <summary>
    ''' Reached only through the F5 key in ConfigMenu_KeyDown. It replaces the screen with printer
    ''' data and resets the INI fields, but it neither saves nor moves the _sTabela baseline, so a
    ''' later F12 sees the change and writes it.
    ''' </summary>
    Private Sub F5Button_Click(sender As System.Object, e As System.EventArgs)

        Try
            If MessageBox.Show(Me, "Deseja Atualizar os Dados?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            VerificaDados()
            DadosIni("RW")

            ' Logs the refresh against the company's billing date rather than today's date.
            Conexao.Util.Registra_Ocor("Atualizou Dados Configuração! Terminal: " & _sNroTerminal & " Tipo: " & _sTipo & " Serie: " & SerieLabel.Text & " Tabela: " & _sTabela,
                                       _oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "T", _sNroTerminal, ProPublicas.sUser, _oComando.Connection)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' A prompt appears only when the current snapshot differs from the baseline. Otherwise resp
    ''' keeps its initial Yes and the form closes straight away.
    ''' </summary>
    Private Sub f9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f9Button.Click

        Dim resp As DialogResult = DialogResult.Yes

        Try
            ' The key handler calls this method directly, so the Enabled flag also stops a second
            ' run while a first is still open.
            If Not f9Button.Enabled Then
                Exit Sub
            End If
            f9Button.Enabled = False

            VerTela(_sTela)
            If _sTabela <> _sTela Then
                ' No is the default button, so pressing Enter keeps the form open with the edits.
                resp = MessageBox.Show(Me, "Dados Alterados Serão Ignorados." & vbCr & "Confirma Abandono Mesmo Asssim ?",
                                       "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If

            If resp = Windows.Forms.DialogResult.Yes Then
                Sair()
            End If
            f9Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f9Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Saves only when the snapshot differs from the baseline. Each save inserts a new record with
    ''' the fields, the installation timestamp and the PAF report and version values from
    ''' ClassFuncoes._oWelsarel.
    ''' </summary>
    Private Sub f12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles f12Button.Click

        Dim sDataSeven As String = ""

        Try
            If Not f12Button.Enabled Then
                Exit Sub
            End If
            f12Button.Enabled = False

            VerTela(_sTela)
            If _sTabela = _sTela Then
                f12Button.Enabled = True
                Exit Sub
            End If

            ' The date and the time fields are joined into one timestamp only when both are
            ' filled. For example, a date with an empty time saves an empty timestamp.
            If dataisntsbTextBox.Text.Trim <> "" AndAlso horaisntTextBox.Text.Trim <> "" Then
                sDataSeven = _oData.CToST(dataisntsbTextBox.Text.Trim & " " & horaisntTextBox.Text.Trim)
            Else
                sDataSeven = ""
            End If

            ' Repaints the form before the database call.
            Me.Refresh()

            _oComando.CommandText = ClassComando.InsertDadosPaf(ProPublicas.sCodLoja, _sNroTerminal, SerieLabel.Text,
                TipoTextBox.Text.Trim, marcaTextBox.Text.Trim, modeloTextBox.Text.Trim, versaosbTextBox.Text.Trim, sDataSeven,
            NSequencialTextBox.Text.Trim, cnpjTextBox.Text.Trim, Me.EstadualTextBox.Text.Trim, MunicipalTextBox.Text.Trim, "",
            MD5TextBox.Text.Trim, "", "", NumeroUsuariotextBox.Text.Trim, ClassFuncoes._oWelsarel.sPAFLaudo, ClassFuncoes._oWelsarel.sPAFLaudo, ClassFuncoes._oWelsarel.sPAFCotepeVersao,
            CodigoNacionalTextBox.Text.Trim, verdllabTextBox.Text.Trim)
            ' If the insert fails, neither the INI nor the baseline changes, so the edits still
            ' count as unsaved.
            If _oAdo.GenericExecSqlNonQuery(_oComando) = False Then
                MessageBox.Show(Me, "Não Foi Possível Gravar as Alterações!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' After a successful insert the certificate fields go to the INI and the baseline
                ' is retaken, so a following F9 closes without asking.
                Me.DadosIni("W")
                VerTela(_sTabela)
            End If
            f12Button.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f12Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' sFuncao "W" takes the certificate type from the radio buttons. Any other mode first fills
    ''' the fields with placeholder text and type A1, and the SC credential number and URL as well
    ''' when the company's UF is SC. It then passes them, with the same mode, to the same INI calls
    ''' used for writing.
    ''' </summary>
    Private Sub DadosIni(ByVal sFuncao As String)

        Try
            Dim sCertTipo As String
            Dim sUF As String

            If sFuncao = "W" Then
                If Me.RadioButtonTpCertA1.Checked = True Then
                    sCertTipo = "A1"
                Else
                    sCertTipo = "A3"
                End If
            Else
                sUF = Auxiliares.Publicas.drEmpresa("UF").ToString
                If sUF = "SC" Then
                    'Valores SEFAZ/SANTA CATARINA
                    TextBoxNrCredenciamento.Text = "[NUMERO CREDENCIAMENTO]"
                    TextBoxUrlSefaz.Text = "http://webservices.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx"
                End If
                TextBoxArqCertificado.Text = "[nome do certificado.pfx]"
                TextBoxSenhaCertificado.Text = "[senha do certificado]"

                sCertTipo = "A1"
            End If

            ' This key is read or written according to sFuncao, like the keys below.
            Auxiliares.Publicas.objINI.VarInis(_sSecao, "Uso do Sistema Interno NumeroCredenciamento", TextBoxNrCredenciamento.Text, _sFileINI, sFuncao)

            Auxiliares.Publicas.objINI.VarInis(_sSecao, "URL Envio", TextBoxUrlSefaz.Text, _sFileINI, sFuncao)

            Auxiliares.Publicas.objINI.VarIni(_sSecao, "Cliente Certificado Tipo", sCertTipo, _sFileINI, sFuncao)
            Auxiliares.Publicas.objINI.VarInis(_sSecao, "Cliente Certificado Arquivo", TextBoxArqCertificado.Text, _sFileINI, sFuncao)
            Auxiliares.Publicas.objINI.VarInis(_sSecao, "Cliente Certificado Senha", TextBoxSenhaCertificado.Text, _sFileINI, sFuncao)

            ' Uses sCertTipo as it stands after the VarIni call. Any value other than "A1" selects
            ' A3.
            RadioButtonTpCertA1.Checked = (sCertTipo.Trim = "A1")
            If RadioButtonTpCertA1.Checked = False Then
                RadioButtonTpCertA3.Checked = Not RadioButtonTpCertA1.Checked
                ' The handler is called by hand because setting Checked to False when it is
                ' already False raises no CheckedChanged. Without this call the label and password
                ' box could show the A1 state while A3 is selected.
                RadioButtonTpCertA1_CheckedChanged(Nothing, Nothing)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DadosIni", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' DadosIni runs first, so the baseline taken at the end of the found-row branch includes the
    ''' INI fields.
    ''' </summary>
    Private Sub CarregaDados()

        Dim dtDados As New DataTable
        Dim oFiscal As New Fiscal.Terminal

        Try
            DadosIni("RW")

            _oComando.CommandText = ClassComando.DadosPaf(ProPublicas.sCodLoja, _sNroTerminal)
            If _oAdo.GenericReadSql(dtDados, _oComando, "Dados") = True AndAlso dtDados.Rows.Count > 0 Then
                _drDados = dtDados.Rows(0)

                oFiscal.sTerminal = _sNroTerminal
                oFiscal.sTipo = _sTipo
                ' The serial number shown on screen comes from the printer file read by
                ' ArquivoEcf, not from the row. The row's NRO_SERIE goes into idfabricanteTextBox.
                ArquivoEcf(oFiscal)

                cnpjTextBox.Text = _drDados.Item("NRO_CNPJ_DESENVOLVEDOR").ToString
                EstadualTextBox.Text = _drDados.Item("DSC_ESTADUAL_DESENVOLVEDOR").ToString
                MunicipalTextBox.Text = _drDados.Item("DSC_MUNICIPAL_DESENVOLVEDOR").ToString

                TipoTextBox.Text = _drDados.Item("FLG_TIPO").ToString
                marcaTextBox.Text = _drDados.Item("DSC_MARCA").ToString
                modeloTextBox.Text = _drDados.Item("DSC_MODELO").ToString
                SerieLabel.Text = oFiscal.sNroSerie.ToString
                idfabricanteTextBox.Text = _drDados.Item("NRO_SERIE").ToString
                verdllabTextBox.Text = _drDados.Item("DSC_VERSAO_ECF").ToString

                MD5TextBox.Text = _drDados.Item("COD_MD5").ToString
                VersaoPafTextBox.Text = _drDados.Item("DSC_VERSAO_PAF").ToString
                nomepafTextBox.Text = _drDados.Item("DSC_LAUDO_PAF").ToString

                versaosbTextBox.Text = _drDados.Item("DSC_VERSAO_SOFTWARE").ToString
                ' The date and the time boxes are both taken from the single
                ' DTA_INSTALACAO_SOFTWARE value.
                dataisntsbTextBox.Text = _oData.DToC(_drDados.Item("DTA_INSTALACAO_SOFTWARE"))
                horaisntTextBox.Text = _oData.DToHS(_drDados.Item("DTA_INSTALACAO_SOFTWARE"))

                NSequencialTextBox.Text = _drDados.Item("NRO_SEQUENCIAL").ToString
                NumeroUsuariotextBox.Text = _drDados.Item("NRO_USUARIO").ToString

                CodigoNacionalTextBox.Text = _drDados.Item("COD_NACIONAL").ToString
                VerTela(_sTabela)
            Else
                ' With no saved row, _sTabela stays empty. The snapshot always ends with the two
                ' Boolean strings, so it is never empty, and F9 will ask and F12 will save even if
                ' the printer is not queried.
                If MessageBox.Show(Me, "Buscar Dados da ECF ?", "Atenção",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    VerificaDados()
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro CarregaDados" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A1 uses a certificate file and password. Any other state labels the box for a serial number
    ''' or name and disables the password, matching the brace format described in the tooltip.
    ''' </summary>
    Private Sub RadioButtonTpCertA1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonTpCertA1.CheckedChanged

        If RadioButtonTpCertA1.Checked = True Then
            LabelArqCertificado.Text = "Arquivo Certificado"
            TextBoxSenhaCertificado.Enabled = True
        Else
            LabelArqCertificado.Text = "Nr Série / Nome"
            TextBoxSenhaCertificado.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Reuses an open connection. Any exception while reading its state, for example when the
    ''' connection has not been created, counts as not connected, and the connection then goes
    ''' through ProPublicas.VerDadosInicial.
    ''' </summary>
    Private Function Conectar() As Boolean

        Dim oServer As New Util.Server
        Dim bJaConectado As Boolean

        Try
            bJaConectado = False
            Try
                bJaConectado = (_oComando.Connection.State = ConnectionState.Open)
            Catch ex As Exception
            End Try
            If bJaConectado = False Then
                bJaConectado = ProPublicas.VerDadosInicial(Me, oServer, _oComando.Connection, False, False, ProPublicas.sCodLoja)
            End If

        Catch ex As Exception
            Throw New Exception("Erro Conectar" & vbCrLf & ex.Message)
        End Try

        Return bJaConectado

    End Function

    Private Sub ConfigMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' Using ToolTips
            ' Set up the ToolTip text for the TextBoxes.
            Me.ToolTip1.SetToolTip(Me.TextBoxArqCertificado, "Tipo A3, para Nr de Série" & vbCr & "Iniciar e Finalizar com Chaves, Ex: " & vbCr & "{NUMERO DE SERIE}")

            ' The INI is looked up in the current directory, so its location depends on the
            ' working directory when the form opens.
            _sFileINI = Path.Combine(CurDir, "online.ini")
            _sSecao = "SEFAZ-PAF"
            ' Without a connection the form closes at once. Errors raised by CarregaDados arrive
            ' here prefixed with their method name and are shown.
            If Me.Conectar = True Then
                CarregaDados()
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConfigMenu_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Queries the printer in a fixed order: file, DLL version, model, software version, software
    ''' date, sequential number and user number. Each step's error text is copied from _sbErro into
    ''' sbMsg and the buffer is cleared, so each message is tied to the step that produced it, and
    ''' all of them are shown together at the end.
    ''' </summary>
    Private Sub VerificaDados()

        Dim oMsg As FrmShowAlert = Nothing

        Dim oFiscal As New Fiscal.Terminal
        Dim sbTmp As New StringBuilder
        Dim sbMsg As New StringBuilder

        Dim sModelo As String = ""
        Dim sNroSerie As String = ""
        Dim sTipoSb As String = ""
        Dim sDataSb As String = ""
        Dim sNumeroEcf As String = ""
        Dim sMarca As String = ""
        Dim sVersaoSb As String = ""
        Dim sCodNacional As String = ""

        ' Opens the progress window before the Try so that the Finally can always close it, even
        ' when a query throws.
        IniciaShow(oMsg, "Verificando Dados ECF", Me)

        Try
            oFiscal.sTerminal = _sNroTerminal
            oFiscal.sTipo = _sTipo

            'Inicializa '
            _sbErro.Clear()
            ' The serial number from the printer file fills both the label and the manufacturer ID
            ' box, replacing the database value.
            IniciaShow(oMsg, "Dados ECF (ArquivoECF)", Me, 0, True)
            ArquivoEcf(oFiscal)
            SerieLabel.Text = oFiscal.sNroSerie.ToString
            idfabricanteTextBox.Text = oFiscal.sNroSerie.ToString
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("ArquivoEcf: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            IniciaShow(oMsg, "Dados ECF (VersaoDLL)", Me, 0, True)
            'Inicializa '
            sbTmp.Clear()
            VersaoDll(_sTipo, sbTmp)
            verdllabTextBox.Text = sbTmp.ToString
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("Versaodll: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            IniciaShow(oMsg, "Dados ECF (Modelo)", Me, 0, True)
            ModeloEcf(_sTipo, sModelo, sMarca, sNroSerie, sCodNacional, sTipoSb)
            marcaTextBox.Text = sMarca
            modeloTextBox.Text = sModelo
            CodigoNacionalTextBox.Text = sCodNacional
            TipoTextBox.Text = sTipoSb
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("ModeloEcf: " & _sbErro.ToString)
                _sbErro.Clear()
            End If
            ' Developer and PAF identification come from ClassFuncoes._oWelsarel, not from the
            ' printer.
            cnpjTextBox.Text = ClassFuncoes._oWelsarel.sCNPJ
            EstadualTextBox.Text = ClassFuncoes._oWelsarel.sInscricaoEst
            MunicipalTextBox.Text = ClassFuncoes._oWelsarel.sInscricaoMun
            MD5TextBox.Text = ClassFuncoes._oWelsarel.sMD5
            VersaoPafTextBox.Text = ClassFuncoes._oWelsarel.sPAFCotepeVersao
            nomepafTextBox.Text = ClassFuncoes._oWelsarel.sSistemaNome

            IniciaShow(oMsg, "Dados ECF (VersaoSB)", Me, 0, True)
            VersaoSb(_sTipo, sVersaoSb)
            versaosbTextBox.Text = sVersaoSb
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("VersaoSb: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            IniciaShow(oMsg, "Dados ECF (DataSB)", Me, 0, True)
            DataSb(_sTipo, sDataSb)
            ' An empty date from the printer clears both boxes. Otherwise the same string gives
            ' the date through SToC and the time through SToDT followed by DToHS.
            If sDataSb <> String.Empty Then
                dataisntsbTextBox.Text = _oData.SToC(sDataSb)
                horaisntTextBox.Text = _oData.DToHS(_oData.SToDT(sDataSb))
            Else
                dataisntsbTextBox.Text = String.Empty
                horaisntTextBox.Text = String.Empty
            End If
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("DataSB: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            IniciaShow(oMsg, "Dados ECF (Nr Sequencial ECF)", Me, 0, True)
            'Inicializa '
            sNumeroEcf = ""
            NumeroECF(_sTipo, sNumeroEcf)
            If sNumeroEcf <> String.Empty Then
                NSequencialTextBox.Text = sNumeroEcf
            Else
                NSequencialTextBox.Text = String.Empty
            End If
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("NumeroECF: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            IniciaShow(oMsg, "Dados ECF (Nr Usuario)", Me, 0, True)
            'Inicializa '
            sNumeroEcf = ""
            NumeroCaixa(_sTipo, sNumeroEcf)
            If sNumeroEcf <> String.Empty Then
                NumeroUsuariotextBox.Text = sNumeroEcf
            Else
                NumeroUsuariotextBox.Text = String.Empty
            End If
            If _sbErro.ToString <> String.Empty Then
                sbMsg.AppendLine("NumeroCaixa: " & _sbErro.ToString)
                _sbErro.Clear()
            End If

            If sbMsg.ToString <> String.Empty Then
                MessageBox.Show(Me, sbMsg.ToString, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbCrLf & ex.Message)
        Finally
            FechaShow(oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the trimmed text of every field, the certificate fields and both radio states into one
    ''' string. Comparing two such strings is the only way changes are detected, so a field left out
    ''' here is never treated as an edit.
    ''' </summary>
    Private Sub VerTela(ByRef sInformacao As String)

        Try
            sInformacao = String.Empty
            sInformacao = cnpjTextBox.Text.Trim & EstadualTextBox.Text.Trim & MunicipalTextBox.Text.Trim &
                TipoTextBox.Text.Trim & marcaTextBox.Text.Trim & modeloTextBox.Text.Trim & SerieLabel.Text.Trim &
                idfabricanteTextBox.Text.Trim & verdllabTextBox.Text.Trim & MD5TextBox.Text.Trim & VersaoPafTextBox.Text.Trim &
                nomepafTextBox.Text.Trim & versaosbTextBox.Text.Trim & dataisntsbTextBox.Text.Trim & horaisntTextBox.Text.Trim &
                NSequencialTextBox.Text.Trim & NumeroUsuariotextBox.Text.Trim & CodigoNacionalTextBox.Text & TextBoxNrCredenciamento.Text &
                TextBoxUrlSefaz.Text & TextBoxArqCertificado.Text & TextBoxSenhaCertificado.Text & RadioButtonTpCertA1.Checked.ToString &
                RadioButtonTpCertA3.Checked.ToString

        Catch ex As Exception
            Throw New Exception("Erro VerTela" & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub ConfigMenu_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            ' F5, F9 and F12 call the handlers directly, bypassing the buttons, so the Enabled
            ' checks inside those handlers are what block re-entry.
            Select Case e.KeyValue
                Case Keys.F1
                    If _bMaster = True Then
                        MessageBox.Show(Me, "Teclas de Atalho:" & vbNewLine &
                                            "F5: Atualiza Dados" & vbNewLine &
                                            "F8: Deleta Dados", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Case Keys.F5
                    Me.F5Button_Click(New Object, New EventArgs)

                Case Keys.F9
                    f9Button_Click(sender, New EventArgs)

                Case Keys.F12
                    f12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ConfigMenu_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
