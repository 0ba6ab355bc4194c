' Edits the carrier and transported-volume data of an invoice, which the caller passes in and gets
' back through _strTransport. Load checks the connection, fills the state and freight combos,
' shows the incoming values, then appends the saved default and fixed additional-data text. The
' user can look up a carrier by pressing Enter in the name box, or load the saved default carrier
' with F2 or the link. F12 optionally saves the current carrier and additional data as the
' defaults, copies every control back into _strTransport and returns OK. F9 and closing the window
' both go through the abandon question, and _bClose decides whether the window may actually close.
Imports System.IO
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Public Class FormTransportadora
    ''' <summary>
    ''' Connection used for the state list and carrier lookups; Load rejects the form unless this is
    ''' set and has the expected connection type.
    ''' </summary>
    Public _oCNX As Object
    ''' <summary>
    ''' Only "S" turns on reading and writing of the default additional-data text in
    ''' DadosAdicionaisPadrao; the "N" default leaves that feature off.
    ''' </summary>
    Public _sDadosPadrao As String = "N"
    ''' <summary>
    ''' Carrier record in both directions: DesenharTela reads it on load and DadosTransportador
    ''' overwrites it on F12.
    ''' </summary>
    Public _strTransport As Nota.Transportador
    Public _tpConexao As TipoConexao = TipoConexao.jPafECF
    ''' <summary>
    ''' Folder holding the notas.ini that supplies the fixed lines Linha4 to Linha6; an empty value
    ''' skips those lines.
    ''' </summary>
    Public sDiretorioArquivoTexto As String = "c:\tempntf\"
    ''' <summary>
    ''' Set just before any intended close, so FormClosing lets the window go without asking the
    ''' abandon question again.
    ''' </summary>
    Private _bClose As Boolean = False
    ''' <summary>
    ''' Carrier name last loaded by GetTransportadoras; pressing Enter on an unchanged name skips a
    ''' repeat query.
    ''' </summary>
    Private _sTransportadora As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        KeyPreview = True

        'propriedades form
        MinimizeBox = True
        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Transportador / Volumes Transportados"
        MinimumSize = New Size(Width, Height)
        ShowInTaskbar = False
        ControlBox = True

        'em maiusculo para qualquer textbox 
        For Each ctrl As Control In Me.Controls
            If ctrl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                DirectCast(ctrl, TextBox).CharacterCasing = CharacterCasing.Upper
            ElseIf ctrl.GetType Is GetType(System.Windows.Forms.ComboBox) Then
                DirectCast(ctrl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            End If
        Next

        ToolTip1.SetToolTip(LinkLabelTransportadorPadrao, "Busca Informações do Transportador Gravado Como Padrão")

        'CNPJCPF
        EditCNPJCPF.InputType = ZenreRa.TEdit._ITipo.iTexto
        ' 14 fits a CNPJ written as digits only; DesenharTela strips the punctuation so an
        ' incoming formatted value still fits.
        EditCNPJCPF.MaxLength = 14
        EditCNPJCPF.TextAlign = HorizontalAlignment.Left
        EditCNPJCPF.Text = ""

        'IE
        TextBoxIE.MaxLength = 14

        'RNTRC
        EditRNTRC.InputType = ZenreRa.TEdit._ITipo.iTexto
        ' The frame lines are anchored so that they stretch with the form when it is resized
        ' beyond MinimumSize, which was set to the designer size.
        EditRNTRC.MaxLength = 20
        EditRNTRC.TextAlign = HorizontalAlignment.Left
        EditRNTRC.Text = ""

        'placa
        TextBoxPlacaVeiculo.MaxLength = 7

        'qtde
        EditQtde.Decimais = 15
        EditQtde.InputType = ZenreRa.TEdit._ITipo.iInteger
        EditQtde.Decimais = 0

        lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

        lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom

        lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom

        lblMiddleLineTop.Anchor = AnchorStyles.Left Or AnchorStyles.Right

        lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom

        lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case &H112 ''Evento WM_SYSCOMMAND
                ' Minimize is taken over: MostrarDesktop runs and the message never reaches the
                ' base handler, so the form itself does not minimize.
                If m.WParam.ToInt32() = &HF020 Then '' Evento no Clique BOTAO Minimizar. &HF020 = 61472 = SC_MINIMIZE
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
            Case Else '' Outra mensagem sem ser Minimizar/Restaurar/Fechar
        End Select
        MyBase.WndProc(m)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds a class-style bit to the window class before the handle is created.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Exits if the buttons are already disabled, so a second F9 from the keyboard while
            ' the question is open cannot stack another dialog.
            If Not F9Button.Enabled Then
                Exit Sub
            End If
            ' The focused control is remembered so that focus can go back to the same field when
            ' the user declines to abandon.
            Dim c As Control = Me.ActiveControl

            F9Button.Enabled = False
            F12Button.Enabled = False

            If MessageBox.Show(Me, "Abandonar Emissão da Nota Fiscal ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                ' _bClose must be set before Close so that FormClosing does not call this method
                ' again and ask a second time.
                _bClose = True
                Me.Close()
            Else
                F9Button.Enabled = True
                F12Button.Enabled = True
                Me.ActiveControl = c
                c.Focus()
                c.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If Not F12Button.Enabled Then
                Exit Sub
            End If


            ' Both buttons are disabled while saving, so F9 or F12 pressed again meanwhile exits
            ' at the Enabled check; Finally turns them back on whether or not the save succeeds.
            F9Button.Enabled = False
            F12Button.Enabled = False

            '---gravar padrão
            If CheckBoxPadrao.Checked Then
                DadosPadrao("W"c)
                DadosAdicionaisPadrao("W"c)
            End If

            '---gravar dados
            DadosTransportador()

            'fecha
            _bClose = True
            ' _bClose is set first, so the close that DialogResult triggers on a modal form passes
            ' FormClosing without the abandon prompt.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub LinkLabelTransportadorPadrao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelTransportadorPadrao.LinkClicked
        ' Reading the defaults may ask a second confirmation inside DadosPadrao when data is
        ' already present.
        If MessageBox.Show(Me, "Utilizar Dados Padrão do Transportador ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            DadosPadrao("R"c)
        End If
    End Sub

    Private Sub FormTransportadora_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close not flagged by _bClose, such as the title-bar close button or Alt+F4, goes
        ' through the abandon question; if the user answers No, the close is cancelled.
        If Not _bClose Then
            Call F9Button_Click(sender, Nothing)
            If Not _bClose Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub FormTransportadora_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            '---------------------------------------------------------------------------------------
            If _oCNX Is Nothing OrElse _oCNX.GetType <> Conexao.GenericCommand.GenericConnection.GetType Then
                Throw New Exception("Nao Informado a Base de Dados Para Conexão")
            End If

            '---preencher combos
            Call PreencherCombos()

            '---desenhar a tela
            Call DesenharTela()

            '---dados adicionais padrão
            Call DadosAdicionaisPadrao("R"c)

            '---dados adicionais fixos
            Call DadosAdicionaisFixo()

            Me.ActiveControl = TextBoxNomeRzSocial
            TextBoxNomeRzSocial.Select()
            TextBoxNomeRzSocial.SelectAll()

            System.Windows.Forms.SendKeys.Send("%")
            System.Windows.Forms.SendKeys.Send("%")
        Catch ex As Exception
            MessageBox.Show("FormTransportadora" & vbCr & ex.Message)
            ' _bClose is set so that this error close is not turned into the abandon question.
            _bClose = True
            Me.Close()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the read succeeds and yields at least one row; any exception is
    ''' rethrown with the method name in front of its message.
    ''' </summary>
    Private Shared Function BuscaUF(ByRef dtUF As DataTable, oConexao As Object) As Boolean
        Dim cmd As New Conexao.GenericCommand
        Dim sql As New Conexao.ADOSeven.GenericSql

        BuscaUF = False

        Try
            cmd.Connection = oConexao
            cmd.CommandText = Almevik.StringConexao.UnidadesFederecao

            dtUF = New DataTable
            BuscaUF = sql.GenericReadSql(dtUF, cmd, "TB_UF", Nothing, True) AndAlso dtUF.Rows.Count > 0

        Catch ex As Exception
            Throw New Exception("BuscaUF - " & vbCrLf & ex.Message)
        End Try
    End Function 'Buscar UF

    ''' <summary>
    ''' Carrier identity fields are overwritten only when the incoming record has a name or a CNPJ;
    ''' otherwise the controls keep their current values.
    ''' </summary>
    Private Sub DesenharTela()
        'transportador
        If Not String.IsNullOrEmpty(_strTransport.sRazao) OrElse Not String.IsNullOrEmpty(_strTransport.sCnpj) Then
            _sTransportadora = TextBoxNomeRzSocial.Text
            TextBoxNomeRzSocial.Text = _strTransport.sRazao
            ' Punctuation is removed so the value fits MaxLength 14, for example
            ' 12.345.678/0001-90 (18 chars) becomes 12345678000190 (14).
            EditCNPJCPF.Text = If(_strTransport.sCnpj, "").Replace(".", "").Replace("-", "").Replace("/", "")
            TextBoxEndereco.Text = _strTransport.sEndereco
            TextBoxMunicipio.Text = _strTransport.sMunicipio
            ComboBoxUF.Text = _strTransport.sUf
            TextBoxIE.Text = _strTransport.sInscricao
        End If

        'outras despesas
        If _strTransport.dFreteValor > 0 Then 'frete
            EditValorFrete.Text = objAUX.FormatDec(CStr(_strTransport.dFreteValor), EditValorFrete.Decimais, True)
            EditValorFrete.Enabled = False
            Dim nI As Integer = ComboBoxModalidadeFrete.FindString(_strTransport.sFreteModalidade & " - ")
            If nI > -1 Then
                ComboBoxModalidadeFrete.SelectedIndex = nI
                ComboBoxModalidadeFrete.Enabled = False
            End If
        End If
        If _strTransport.dOutrasDespesas > 0 Then 'despesas
            EditOutrasDespesas.Text = objAUX.FormatDec(CStr(_strTransport.dOutrasDespesas), EditOutrasDespesas.Decimais, True)
            EditOutrasDespesas.Enabled = False
        End If
        ' The volume fields are always copied, even when they are zero or empty in the incoming
        ' record.
        EditPesoBruto.Text = CStr(_strTransport.strTranspVolume.dPesoBruto)
        EditPesoLiquido.Text = CStr(_strTransport.strTranspVolume.dPesoLiquido)
        TextBoxNumero.Text = _strTransport.strTranspVolume.sNumero
        EditQtde.Text = _strTransport.strTranspVolume.sQuantidade
    End Sub

    ''' <summary>
    ''' cFuncao "R" loads the saved default carrier into the controls, and "W" saves the current
    ''' controls as the default; the same six Configuracao calls serve both modes.
    ''' </summary>
    Private Sub DadosPadrao(cFuncao As Char)

        ' Starts as Yes, so a write always proceeds; only a read can be stopped by the user's
        ' answer below.
        Dim oGravar As DialogResult = System.Windows.Forms.DialogResult.Yes

        If cFuncao = "R"c Then
            ' The replace prompt appears only when the record or the name/CNPJ boxes already hold
            ' something; on an empty form the defaults load without asking.
            If Not String.IsNullOrEmpty(_strTransport.sRazao) OrElse Not String.IsNullOrEmpty(_strTransport.sCnpj) OrElse Not String.IsNullOrEmpty(TextBoxNomeRzSocial.Text) OrElse Not String.IsNullOrEmpty(EditCNPJCPF.Text) Then
                oGravar = MessageBox.Show(Me, "Substituir Dados Existentes, Pelos Dados do Transportador Padrão ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If
        End If

        '--------------------------------------------
        If oGravar = System.Windows.Forms.DialogResult.Yes Then
            Dim sRazao As String = ""
            Dim sCnpj As String = ""
            Dim sEndereco As String = ""
            Dim sMunicipio As String = ""
            Dim sUf As String = ""
            Dim sInscricao As String = ""

            ' For a read, these locals stay empty going into the calls, and whatever they hold
            ' afterwards is what lands in the controls below.
            If cFuncao = "W"c Then
                sRazao = TextBoxNomeRzSocial.Text.Trim
                sCnpj = EditCNPJCPF.Text.Trim
                sEndereco = TextBoxEndereco.Text.Trim
                sMunicipio = TextBoxMunicipio.Text.Trim
                sUf = ComboBoxUF.Text.Trim
                sInscricao = TextBoxIE.Text.Trim
            End If

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "Rz Social", _
                                                     sRazao, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "CNPJCPF", _
                                                     sCnpj, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "Endereco", _
                                                     sEndereco, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "Municipio", _
                                                     sMunicipio, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "UF", _
                                                     sUf, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "IE", _
                                                     sInscricao, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            If cFuncao = "R"c Then
                ' Values are trimmed again before display, whichever way they were stored.
                TextBoxNomeRzSocial.Text = sRazao.Trim
                EditCNPJCPF.Text = sCnpj.Trim
                TextBoxEndereco.Text = sEndereco.Trim
                TextBoxMunicipio.Text = sMunicipio.Trim
                ComboBoxUF.Text = sUf.Trim
                TextBoxIE.Text = sInscricao.Trim
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends up to three fixed lines (Linha4 to Linha6) to the additional data, but only when the
    ''' notas.ini in the current directory has Padrao=S under Dados Adicionais.
    ''' </summary>
    Private Sub DadosAdicionaisFixo()
        Dim sLinha As String = "N"

        Call objINI.VarInis("Dados Adicionais", "Padrao", sLinha, IO.Path.Combine(CurDir(), "notas.ini"), "R")
        ' A Nothing result is treated as "N", so a missing key turns the feature off.
        sLinha = If(sLinha, "N").Trim
        If sLinha <> "S" Then
            Exit Sub
        End If

        If sDiretorioArquivoTexto = String.Empty Then
            Exit Sub
        End If

        ' The lines are appended with no separator, so each line's own text decides the spacing; a
        ' blank line is skipped.
        Call objINI.VarInis("Auxiliar", "Linha4", sLinha, IO.Path.Combine(Me.sDiretorioArquivoTexto, "notas.ini"), "R")
        If sLinha.Trim <> "" Then
            RichTextBoxDadosAdicionais.Text = RichTextBoxDadosAdicionais.Text & sLinha
        End If
        Call objINI.VarInis("Auxiliar", "Linha5", sLinha, IO.Path.Combine(Me.sDiretorioArquivoTexto, "notas.ini"), "R")
        If sLinha.Trim <> "" Then
            RichTextBoxDadosAdicionais.Text = RichTextBoxDadosAdicionais.Text & sLinha
        End If
        Call objINI.VarInis("Auxiliar", "Linha6", sLinha, IO.Path.Combine(Me.sDiretorioArquivoTexto, "notas.ini"), "R")
        If sLinha.Trim <> "" Then
            RichTextBoxDadosAdicionais.Text = RichTextBoxDadosAdicionais.Text & sLinha
        End If
    End Sub

    ''' <summary>
    ''' Works like DadosPadrao but for the additional-data text, and only when _sDadosPadrao is "S";
    ''' reading appends to the text rather than replacing it.
    ''' </summary>
    Private Sub DadosAdicionaisPadrao(cFuncao As Char)

        If _sDadosPadrao = "S" Then
            Dim sDadosAdicionais As String = ""

            If cFuncao = "W"c Then
                ' The trimmed text is what gets stored, so leading and trailing blank lines are
                ' not saved.
                sDadosAdicionais = RichTextBoxDadosAdicionais.Text.Trim
            End If

            Call Almevik.ProPublicas.Configuracao(Me, "Transportador Padrao", "Dados Adicionais", _
                                                     sDadosAdicionais, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, cFuncao)

            If cFuncao = "R"c Then
                RichTextBoxDadosAdicionais.Text = RichTextBoxDadosAdicionais.Text & sDadosAdicionais.Trim
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies every control into _strTransport; this is the only place the form writes the carrier
    ''' record back.
    ''' </summary>
    Private Sub DadosTransportador()

        _strTransport.sRazao = TextBoxNomeRzSocial.Text.Trim
        _strTransport.sCnpj = EditCNPJCPF.Text.Trim
        _strTransport.sEndereco = TextBoxEndereco.Text.Trim
        _strTransport.sMunicipio = TextBoxMunicipio.Text.Trim
        _strTransport.sUf = ComboBoxUF.Text.Trim
        _strTransport.sInscricao = TextBoxIE.Text.Trim

        ' Stores the full combo item text, number and description together, whereas DesenharTela
        ' searches by the number alone.
        _strTransport.sFreteModalidade = ComboBoxModalidadeFrete.Text.Trim

        ' A value that does not parse leaves the field at zero, as Decimal.TryParse does, so a
        ' blank freight box gives 0 rather than an error.
        Decimal.TryParse(EditValorFrete.Text.Trim, _strTransport.dFreteValor)
        Decimal.TryParse(EditOutrasDespesas.Text.Trim, _strTransport.dOutrasDespesas)

        _strTransport.strTranspVeiculo.sPlaca = TextBoxPlacaVeiculo.Text.Trim
        _strTransport.strTranspVeiculo.srNTC = EditRNTRC.Text.Trim
        _strTransport.strTranspVeiculo.sUF = ComboBoxUFVeiculo.Text.Trim


        _strTransport.strTranspVolume.sQuantidade = EditQtde.Text.Trim
        Decimal.TryParse(EditPesoBruto.Text.Trim, _strTransport.strTranspVolume.dPesoBruto)
        Decimal.TryParse(EditPesoLiquido.Text.Trim, _strTransport.strTranspVolume.dPesoLiquido)
        _strTransport.strTranspVolume.sEspecie = TextBoxEspecie.Text.Trim
        _strTransport.strTranspVolume.sMarca = TextBoxMarca.Text.Trim
        _strTransport.strTranspVolume.sNumero = TextBoxNumero.Text.Trim

        ' A new list is built each time, so repeated saves never duplicate seals; every line
        ' becomes one seal, blank lines included.
        _strTransport.strTranspVolume.lstLacres = New List(Of String)
        For Each m As String In RichTextBoxLacres.Lines
            _strTransport.strTranspVolume.lstLacres.Add(m)
        Next

        _strTransport.sDadosAdicionais = RichTextBoxDadosAdicionais.Text.Trim
    End Sub

    ''' <summary>
    ''' Returns True when the name box may lose focus: the name is unchanged since the last load,
    ''' the box was cleared, or exactly one carrier was chosen. No match, or closing the picker
    ''' without a choice, returns False.
    ''' </summary>
    Private Function GetTransportadoras(sTransportadora As String, oConexao As Object) As Boolean
        Dim cmd As New Conexao.GenericCommand
        Dim sql As New Conexao.ADOSeven.GenericSql
        Dim frmGrid As FormGridCheckBox
        GetTransportadoras = False

        Try
            ' An unchanged name returns True at the bottom without querying, so tabbing through an
            ' already loaded carrier costs nothing.
            If _sTransportadora <> sTransportadora Then
                ' Clearing the box also clears the remembered name, so typing the same name again
                ' later runs the query again.
                If sTransportadora = String.Empty Then
                    _sTransportadora = ""
                    TextBoxNomeRzSocial.Text = _sTransportadora
                    Return True
                End If

                cmd.Connection = oConexao
                cmd.CommandText = ClassComando.SelectTransportador(sTransportadora)

                Dim dtTransp As New DataTable
                GetTransportadoras = sql.GenericReadSql(dtTransp, cmd, "TB_TRANSPORTADORAS", Nothing, True) AndAlso dtTransp.Rows.Count > 0

                If GetTransportadoras Then
                    ' Several matches open a picker showing code, trade name and company name; a
                    ' single match is used directly.
                    If dtTransp.Rows.Count > 1 Then
                        'padrão
                        Dim lstColumn As New List(Of Nota.clsColumnsVisible)
                        lstColumn.Add(New Nota.clsColumnsVisible("COD_FABRICANTE", "Código", 70, False))
                        lstColumn.Add(New Nota.clsColumnsVisible("DSC_FANTASIA", "Fantasia", 200, False))
                        lstColumn.Add(New Nota.clsColumnsVisible("DSC_RAZAO", "Razão", 250, False))

                        frmGrid = New FormGridCheckBox
                        frmGrid._objData = New DataTable
                        frmGrid._objData = dtTransp.Copy
                        frmGrid._lstColumn = lstColumn
                        frmGrid.ShowDialog(Me)

                        ' Only a non-empty selection counts; if several rows are checked, only the
                        ' first is used below.
                        GetTransportadoras = Not frmGrid._dtSel Is Nothing AndAlso frmGrid._dtSel.Rows.Count > 0
                        If GetTransportadoras Then
                            dtTransp = New DataTable
                            dtTransp = frmGrid._dtSel.Copy
                        Else
                            dtTransp = Nothing
                        End If
                        frmGrid.Dispose()
                    End If
                Else
                    MessageBox.Show("Transportadora não Localizada !")
                    dtTransp = Nothing
                End If

                ' The first row fills all six identity fields, and its company name becomes the
                ' remembered name for the unchanged-name check.
                If Not dtTransp Is Nothing Then
                    _sTransportadora = dtTransp.Rows(0)("DSC_RAZAO").ToString
                    TextBoxNomeRzSocial.Text = _sTransportadora
                    EditCNPJCPF.Text = dtTransp.Rows(0)("CNPJCPF").ToString
                    TextBoxEndereco.Text = dtTransp.Rows(0)("DSC_ENDERECO").ToString
                    TextBoxMunicipio.Text = dtTransp.Rows(0)("DSC_MUNICIPIO").ToString
                    TextBoxIE.Text = dtTransp.Rows(0)("INSCRICAO_ESTADUAL").ToString
                    ComboBoxUF.Text = dtTransp.Rows(0)("UF").ToString
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name in front; the Enter handler catches it
            ' and shows it in a message box.
            GetTransportadoras = False
            Throw New Exception("GetTransportadoras - " & vbCrLf & ex.Message)
        End Try
    End Function


    Private Sub PreencherCombos()

        'uf
        Dim dtUF As DataTable
        ' The UF list is required: without rows this throws, and Load then closes the form.
        If FormTransportadora.BuscaUF(dtUF, _oCNX) Then
            Dim nI As Integer = -1

            ' Each UF combo gets its own BindingContext so the two combos bound to the same table
            ' keep separate current rows; choosing the carrier state does not move the vehicle
            ' state.
            ComboBoxUF.BindingContext = New BindingContext
            ComboBoxUF.DisplayMember = "UF"
            ComboBoxUF.ValueMember = "DSC_UF"
            ComboBoxUF.DataSource = dtUF

            ComboBoxUFVeiculo.BindingContext = New BindingContext
            ComboBoxUFVeiculo.DisplayMember = "UF"
            ComboBoxUFVeiculo.ValueMember = "DSC_UF"
            ComboBoxUFVeiculo.DataSource = dtUF

            ' Items are written as "number - description" so that DesenharTela can find one by the
            ' prefix "N - " and the default can be found by exact text below.
            For Each objTipo As Nota.enumModalidadeFrete In System.Enum.GetValues(GetType(Nota.enumModalidadeFrete))
                Me.ComboBoxModalidadeFrete.Items.Add(CInt(objTipo).ToString & " - " & clsEnum.ToDescriptionFromEnum(objTipo))
            Next
            Me.ComboBoxModalidadeFrete.DropDownWidth = Me.ComboBoxModalidadeFrete.DropDownWidth + 120

            ' Both state combos start on the company's UF; DesenharTela may later replace the
            ' carrier state.
            ComboBoxUF.Text = drEmpresa("UF").ToString.Trim
            ComboBoxUFVeiculo.Text = drEmpresa("UF").ToString.Trim

            nI = ComboBoxModalidadeFrete.FindStringExact(CInt(Nota.enumModalidadeFrete.SemFrete).ToString & " - " & clsEnum.ToDescriptionFromEnum(Nota.enumModalidadeFrete.SemFrete))
            ' The no-freight mode is preselected; if the exact text is not found, nI is -1 and the
            ' combo is left with no selection.
            ComboBoxModalidadeFrete.SelectedIndex = nI

        Else
            Throw New Exception("Lista de UF Não Cadastradas")
        End If

    End Sub

    Private Sub FormTransportadora_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Any key combined with Shift, Ctrl or Alt is ignored here, so these shortcuts fire only
        ' for the bare key.
        If e.Modifiers <> 0 Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Enter
                ' KeyPreview routes keys here first; only events raised by this form itself are
                ' treated, the sender being cast to Form below.
                If sender.GetType IsNot Me.GetType Then
                    Exit Select
                End If
                ' In ordinary fields Enter acts like Tab; in the name box, focus moves on only
                ' when the carrier lookup returns True, so an unknown name keeps the cursor there.
                If DirectCast(sender, Form).ActiveControl.GetType IsNot GetType(Button) AndAlso DirectCast(sender, Form).ActiveControl.GetType IsNot GetType(RichTextBox) Then
                    e.Handled = True
                    If DirectCast(sender, Form).ActiveControl Is TextBoxNomeRzSocial Then
                        Try
                            If GetTransportadoras(DirectCast(DirectCast(sender, Form).ActiveControl, TextBox).Text, _oCNX) Then
                                ProcessTabKey(True)
                            End If
                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, "Erro GetTransportadoras", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        ProcessTabKey(True)
                    End If
                    Exit Select
                End If
                ' In the seals box, Enter is swallowed only while the box is empty; once text
                ' exists, it is left to the box so seals can be typed one per line for
                ' DadosTransportador.
                If DirectCast(sender, Form).ActiveControl.GetType Is GetType(RichTextBox) Then
                    If DirectCast(DirectCast(sender, Form).ActiveControl, RichTextBox).Name = RichTextBoxLacres.Name AndAlso _
                        DirectCast(DirectCast(sender, Form).ActiveControl, RichTextBox).Text.Trim = String.Empty Then
                        e.Handled = True
                        Exit Select
                    End If
                    ' Enter is always swallowed in the additional-data box.
                    If DirectCast(DirectCast(sender, Form).ActiveControl, RichTextBox).Name = RichTextBoxDadosAdicionais.Name Then
                        e.Handled = True
                        Exit Select
                    End If
                End If
            ' Escape is consumed and does nothing; leaving the form goes through F9 or the close
            ' button instead.
            Case Keys.Escape
                e.Handled = True
            Case Keys.F2
                Call LinkLabelTransportadorPadrao_LinkClicked(sender, Nothing)
                e.Handled = True
            Case Keys.F4
                ' F4 toggles whether F12 also saves the current carrier and additional data as
                ' defaults.
                CheckBoxPadrao.Checked = Not CheckBoxPadrao.Checked
            Case Keys.F9
                F9Button_Click(sender, New EventArgs())
            Case Keys.F12
                F12Button_Click(sender, New EventArgs())
            Case Else
                'não faz nada

        End Select
    End Sub

    ''' <summary>
    ''' Repeats the KeyDown rules at the character level, so Enter or Escape that KeyDown consumed
    ''' does not also reach the field as a typed character.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' Keys.Enter and Keys.Escape convert to characters 13 and 27, the same codes KeyPress
        ' reports for those keys.
        If e.KeyChar = Convert.ToChar(Keys.Enter) OrElse e.KeyChar = Convert.ToChar(Keys.Escape) Then
            ' Buttons are excluded so that Enter and Escape still act on them normally.
            If Me.ActiveControl.GetType IsNot GetType(Button) AndAlso Me.ActiveControl.GetType IsNot GetType(RichTextBox) Then
                e.Handled = True
            Else
                If Me.ActiveControl.GetType Is GetType(RichTextBox) Then
                    If DirectCast(Me.ActiveControl, RichTextBox).Name = RichTextBoxLacres.Name AndAlso _
                        DirectCast(Me.ActiveControl, RichTextBox).Text.Trim = String.Empty Then
                        e.Handled = True
                    ElseIf DirectCast(Me.ActiveControl, RichTextBox).Name = RichTextBoxDadosAdicionais.Name Then
                        e.Handled = True
                    End If
                End If
            End If
        End If
        MyBase.OnKeyPress(e)
    End Sub

End Class
