' Collects the details of an opening or closing term, checks them, and shows them in
' FormReportViewer. The caller sets _sCodloja, and Load gives the shared command its connection.
' After that, F7 (the button or the key) runs VerificaCampos, reads the store's company row with
' that command and fills oFrmRpt._strTermo from the row and the screen fields. It then opens the
' viewer modally with type "T". Enter walks the fields in a fixed order ending on F7Button, and F9
' closes the form.
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

Public Class FormTermo

#Region " Variáveis "

    ''' <summary>
    ''' Reads the company row in F7Button_Click, using _oComando once Load has set its connection.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand

    ''' <summary>
    ''' Store code filtered in SelectEmpresa and quoted in the error message; it must be set before
    ''' F7 is used, because nothing on this form assigns it.
    ''' </summary>
    Public _sCodloja As String

#End Region

#Region " Métodos Formulário "

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click

        Dim dtEmpresa As New DataTable
        Dim oFrmRpt As New FormReportViewer
        Dim oClienteDa As New Data

        Try

            ' FormTermo_KeyDown calls this handler directly, so this check is what stops an F7 key
            ' press from starting a second run while the button is disabled.
            If F7Button.Enabled Then

                If VerificaCampos() Then

                    ' Stays disabled during the query and is re-enabled on both the failure path
                    ' and the success path below.
                    F7Button.Enabled = False
                    F7Button.Select()

                    '---------- Consultando Tabela de Dados ----------
                    _oComando.CommandText = SQLCommandClass.SelectEmpresa(_sCodloja)

                    ' Needs both a true return and at least one row; only Rows(0) is used, and any
                    ' further rows are ignored.
                    If _oAdo.GenericReadSql(dtEmpresa, _oComando, "Empresa", Nothing, True) AndAlso dtEmpresa.Rows.Count > 0 Then

                        With oFrmRpt._strTermo

                            ' City and state joined with a dash, for example DSC_MUNICIPIO
                            ' "Campinas" and UF "SP" give "Campinas - SP".
                            .sDscMunEst = dtEmpresa.Rows(0)("DSC_MUNICIPIO").ToString & " - " & dtEmpresa.Rows(0)("UF").ToString
                            ' Street, number and district, for example "Rua A", "10", "Centro"
                            ' give "Rua A, 10 - Centro".
                            .sDscRuaNum = dtEmpresa.Rows(0)("DSC_ENDERECO").ToString & ", " & dtEmpresa.Rows(0)("NRO_IMOVEL").ToString & " - " & dtEmpresa.Rows(0)("DSC_BAIRRO").ToString
                            .sEmpresa = dtEmpresa.Rows(0)("DSC_RAZAO_SOCIAL").ToString
                            .sCnpj = dtEmpresa.Rows(0)("NRO_CNPJ").ToString
                            ' Built from today's date with the day not zero-padded: on day 5 of
                            ' month 3 of 2024 it is "5 de " followed by NomeMes(3) and " de 2024".
                            .sDtExtenso = System.DateTime.Now.Day & " de " & oClienteDa.NomeMes(System.DateTime.Now.Month) & " de " & System.DateTime.Now.Year
                            .sMunicipio = dtEmpresa.Rows(0)("DSC_MUNICIPIO").ToString
                            .sInsEstadual = dtEmpresa.Rows(0)("DSC_INSCRICAO_ESTADUAL").ToString

                            ' The remaining values are copied from the screen as typed; masked
                            ' boxes pass their text with the slash literals included.
                            .sNroOrdem = nOrdemTextBox.Text
                            ' VerificaCampos only checks that this is not empty; a number too
                            ' large for Integer makes CInt throw, and the Catch below reports it.
                            .iQtdFolhas = CInt(QtdeFolhasTextBox.Text)
                            .sDtInicial = InicialMaskedTextBox.Text
                            .sDtFinal = FinalMaskedTextBox.Text
                            .sNroRegistro = nRegistroTextBox.Text
                            .sOrgCom = OrgaoRegisComercialTextBox.Text
                            .sDtInicio = InicioMaskedTextBox.Text
                            .sResponsavel = ResponsavelTextBox.Text
                            .sCpf = CpfTextBox.Text
                            .sContador = ContadorTextBox.Text
                            .sCrm = CrcTextBox.Text

                            ' If neither option is checked, sFlgTermo keeps whatever value the
                            ' viewer's structure already held.
                            If AberturaRadioButton.Checked Then
                                .sFlgTermo = "A"
                            ElseIf FechamentoRadioButton.Checked Then
                                .sFlgTermo = "F"
                            End If

                        End With

                    Else
                        ' Shown when the read fails or returns no rows; the button is re-enabled
                        ' and the viewer is never opened.
                        MessageBox.Show(Me, "Não Foi Possível Carregar os Dados da Loja " & _sCodloja & "." & ControlChars.NewLine & _
                               "Por Favor Entre em Contato Com Seu Suporte", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        F7Button.Enabled = True
                        Exit Sub

                    End If

                    F7Button.Enabled = True

                    '---------- Mostrando Formulário de Impressão ----------
                    oFrmRpt._sTipo = "T"
                    ' Modal, so this handler resumes only after the viewer is closed.
                    oFrmRpt.ShowDialog(Me)

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            ' Shares the close path with the F9 key through FormTermo_KeyDown.
            Sair()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub CpfTextBox_Validated(sender As Object, e As EventArgs) Handles CpfTextBox.Validated

        Try
            ' A blank field is not checked here; VerificaCampos rejects it when F7 is pressed.
            If Trim(CpfTextBox.Text) <> String.Empty Then

                ' Per its message, ValidCGCPF is expected to accept either a CPF or a CNPJ; it is
                ' called with the trimmed text.
                If Not objAUX.ValidCGCPF(Trim(CpfTextBox.Text)) Then

                    MessageBox.Show(Me, "CPF\CNPJ Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                    ' BeginInvoke posts the Select to the message queue, so focus returns to the
                    ' field after the current focus change has finished rather than during the
                    ' Validated event.
                    BeginInvoke(New MethodInvoker(AddressOf CpfTextBox.Select))
                    CpfTextBox.SelectAll()

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro CpfTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub FormTermo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Must run before any F7 press, because F7Button_Click reuses this command for its
            ' query.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormTermo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

#Region " Método Proprios "

    Private Sub Sair()

        Try
            Me.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

#Region " Validação dos Dados da Tela "

    ''' <summary>
    ''' Checks fields in screen order and stops at the first failure, which gets focus, selected
    ''' text and a message, so the user fixes one field at a time. The radio buttons are not
    ''' checked.
    ''' </summary>
    Private Function VerificaCampos() As Boolean

        Try
            ' The default, so every Exit Function below returns False.
            VerificaCampos = False

            If nOrdemTextBox.Text = String.Empty Then

                nOrdemTextBox.Select()
                nOrdemTextBox.SelectAll()
                MessageBox.Show(Me, "Nº de Ordem Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If QtdeFolhasTextBox.Text = String.Empty Then

                QtdeFolhasTextBox.Select()
                QtdeFolhasTextBox.SelectAll()
                MessageBox.Show(Me, "Qtde. de Folhas Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            ' An untouched date box reads "  /  /". Only that exact text fails, so a partly typed
            ' date such as "12/  /" passes this check.
            If InicialMaskedTextBox.Text = "  /  /" Then

                InicialMaskedTextBox.Select()
                InicialMaskedTextBox.SelectAll()
                MessageBox.Show(Me, "Data Inicial Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If FinalMaskedTextBox.Text = "  /  /" Then

                FinalMaskedTextBox.Select()
                FinalMaskedTextBox.SelectAll()
                MessageBox.Show(Me, "Data Final Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If nRegistroTextBox.Text = String.Empty Then

                nRegistroTextBox.Select()
                nRegistroTextBox.SelectAll()
                MessageBox.Show(Me, "Nº Registro Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If OrgaoRegisComercialTextBox.Text = String.Empty Then

                OrgaoRegisComercialTextBox.Select()
                OrgaoRegisComercialTextBox.SelectAll()
                MessageBox.Show(Me, "Orgão Registro Comercial Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If InicioMaskedTextBox.Text = "  /  /" Then

                InicioMaskedTextBox.Select()
                InicioMaskedTextBox.SelectAll()
                MessageBox.Show(Me, "Início de Atividade Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If ResponsavelTextBox.Text = String.Empty Then

                ResponsavelTextBox.Select()
                ResponsavelTextBox.SelectAll()
                MessageBox.Show(Me, "Responsável Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            ' The digit check in CpfTextBox_Validated only runs on non-blank text, so the empty
            ' case is caught here.
            If CpfTextBox.Text = String.Empty Then

                CpfTextBox.Select()
                CpfTextBox.SelectAll()
                MessageBox.Show(Me, "CPF Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If ContadorTextBox.Text = String.Empty Then

                ContadorTextBox.Select()
                ContadorTextBox.SelectAll()
                MessageBox.Show(Me, "Contador Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            If CrcTextBox.Text = String.Empty Then

                CrcTextBox.Select()
                CrcTextBox.SelectAll()
                MessageBox.Show(Me, "CRC Inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function

            End If

            '----- Dados OK -----
            VerificaCampos = True

        Catch ex As Exception

            VerificaCampos = False
            MessageBox.Show(ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

#End Region

#Region " Métodos Tratamento Teclas "

    ''' <summary>
    ''' Enter moves focus forward through a fixed chain that ends on F7Button. FechamentoRadioButton
    ''' is not in the Handles list, so the chain goes from InicioMaskedTextBox to
    ''' AberturaRadioButton and then on to ResponsavelTextBox.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles nOrdemTextBox.KeyDown, _
        QtdeFolhasTextBox.KeyDown, InicialMaskedTextBox.KeyDown, FinalMaskedTextBox.KeyDown, nRegistroTextBox.KeyDown, _
        OrgaoRegisComercialTextBox.KeyDown, InicioMaskedTextBox.KeyDown, AberturaRadioButton.KeyDown, ResponsavelTextBox.KeyDown, CpfTextBox.KeyDown, _
        ContadorTextBox.KeyDown, CrcTextBox.KeyDown

        Try
            If e.KeyValue = Keys.Enter Then

                ' The control's Name is read through late binding and must match one of the case
                ' strings exactly; any other name leaves focus where it is.
                Select Case CType(sender, Object).name.ToString
                    Case "nOrdemTextBox"
                        QtdeFolhasTextBox.Select()

                    Case "QtdeFolhasTextBox"
                        InicialMaskedTextBox.Select()

                    Case "InicialMaskedTextBox"
                        FinalMaskedTextBox.Select()

                    Case "FinalMaskedTextBox"
                        nRegistroTextBox.Select()

                    Case "nRegistroTextBox"
                        OrgaoRegisComercialTextBox.Select()

                    Case "OrgaoRegisComercialTextBox"
                        InicioMaskedTextBox.Select()

                    Case "InicioMaskedTextBox"
                        AberturaRadioButton.Select()

                    Case "AberturaRadioButton"
                        ResponsavelTextBox.Select()

                    Case "ResponsavelTextBox"
                        CpfTextBox.Select()

                    Case "CpfTextBox"
                        ContadorTextBox.Select()

                    Case "ContadorTextBox"
                        CrcTextBox.Select()

                    Case "CrcTextBox"
                        F7Button.Select()

                End Select

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub FormTermo_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            ' Calls the button handlers directly with new EventArgs, so the keys behave like
            ' clicks, including the Enabled check in F7Button_Click.
            Select Case e.KeyValue
                Case Keys.F7
                    F7Button_Click(sender, New EventArgs)

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormTermo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Shared by the three numeric fields: any character that is neither a digit nor a control
    ''' character is discarded. For example, in "123.4" the dot is dropped while Backspace still
    ''' works. Because CpfTextBox is included, typed CPF/CNPJ text holds digits only.
    ''' </summary>
    Private Sub SomenteNumero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles nOrdemTextBox.KeyPress, QtdeFolhasTextBox.KeyPress, CpfTextBox.KeyPress

        Try
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then e.Handled = True

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro SomenteNumero_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

End Class
