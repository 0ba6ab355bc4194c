' Shows a dialog that prints one label per shipping volume for the fiscal note held in odrInfo,
' which the caller sets before the form loads. Load fills the carrier, start and total fields from
' that row. F12, by button or key, checks the fields, reads the label code and model from
' online.ini, builds a DataTable of label rows and passes it to a label printer routine or a print
' form. F9 asks for confirmation and closes with Cancel. Each button disables both buttons while
' it works, and _bCheckout makes F12 close the form when its attempt ends.
Imports Auxiliares
Imports ZenreRa

Public Class FormImpEtqNFeVolume
    ''' <summary>
    ''' Source row set by the caller before Show; Load throws when it is Nothing. F12 reads
    ''' NOME_FANTASIA, MUNICIPIO_CLIENTE, UF_CLIENTE and NRO_NOTA from it, and also
    ''' ENDERECO_CLIENTE, BAIRRO_CLIENTE, CEP_CLIENTE and DTA_EMISSAO for the two-per-row layout.
    ''' </summary>
    Public odrInfo As DataRow

#Region "Const / Var Private"

    ''' <summary>
    ''' First-activation flag, reset to False in Load, so the one-time setup in the Activated
    ''' handler runs once for each showing.
    ''' </summary>
    Private bShow As Boolean
    ''' <summary>
    ''' When True, the Finally block of F12 closes the form after every print attempt, whether it
    ''' succeeded or failed.
    ''' </summary>
    Public _bCheckout As Boolean = False

#End Region

#Region "Construtor"

    Public Sub New()
        'initialize components
        InitializeComponent()

        'key preview
        KeyPreview = True

        'minimize e maximize box
        MinimizeBox = True
        MaximizeBox = False

        'icone da janela de mensgem
        ShowIcon = False

        ' title
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Etiqueta / Volumes"
        ' Takes the size left by InitializeComponent as the minimum, so the form can only grow;
        ' the anchored frame lines and buttons below follow the resize.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True

        EditIniciarEm.Decimais = 15
        ' Both numeric fields end with zero decimals, so their text holds whole numbers for the
        ' Int32.TryParse calls in F12.
        EditIniciarEm.InputType = TEdit._ITipo.Type_Cpf_01_SemOutras
        EditIniciarEm.Decimais = 0

        ' Five digits cap the total at 99999 volumes.
        EditTotalVolume.MaxLength = 5
        EditTotalVolume.InputType = TEdit._ITipo.Type_Cpf_01_SemOutras
        EditTotalVolume.Decimais = 0

        ' By default the carrier box looks like a label: read-only, with the form background. Load
        ' unlocks it only when the row has no carrier.
        TextBoxTransportador.BackColor = BackColor
        TextBoxTransportador.ForeColor = Color.Maroon
        TextBoxTransportador.ReadOnly = True

        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' Anchored only to the bottom, the buttons keep their distance from the bottom edge and do
        ' not stretch when the form widens.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

#End Region

#Region "WndProc"

    ''' <summary>
    ''' Intercepts two window messages before the default handling.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' For message 71, the form brings itself forward when it is the last entry in
        ' Application.OpenForms and lacks focus. The message still reaches the base handler
        ' afterwards.
        If m.Msg = 71 Then
            'Ativa o formulário
            'mais na frente
            If Application.OpenForms(Application.OpenForms.Count - 1).Name = Name AndAlso Not Focused Then
                Activate()
                Focus()
            End If

        ElseIf m.Msg = 274 Then
            'Minimiza todos os formulários
            'e mostra o desktop
            If m.WParam.ToInt32 = 61472 Then
                ' Message 274 with this WParam is consumed: objAUX.MostrarDesktop runs and Exit
                ' Sub skips MyBase.WndProc, so the form never carries out that system command
                ' itself.
                objAUX.MostrarDesktop()
                Exit Sub
            End If

        End If

        ' Every other message, and message 71, goes to the default handler.
        MyBase.WndProc(m)

    End Sub

#End Region

#Region "CreateParams"

    'remove o botao destro e o sistema
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' desabilita o botao para fechar a form
            Dim prms As CreateParams = MyBase.CreateParams
            ' ORs the one bit into the style the base class built, so every other style Windows
            ' Forms set is kept.
            prms.ClassStyle = (prms.ClassStyle Or &H200)
            Return prms
        End Get
    End Property

#End Region

#Region "F9Button_Click"

    ''' <summary>
    ''' Abandon handler, also called directly from KeyDown on F9. The Enabled check drops repeated
    ''' presses while the confirmation box is open.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Dim ctrAux As Control = Nothing
        ' The active control is saved so focus can return to it when the user answers No.
        Try
            ' verifica se pode clicar no botao
            If F9Button.Enabled = False Then
                Exit Sub
            End If

            ' guarda controle ativo
            ctrAux = Me.ActiveControl

            ' começa a salvar
            F9Button.Enabled = False
            F12Button.Enabled = False

            ' verifica se deseja desprezar a alteracao
            If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
                ' habilita o botao
                F9Button.Enabled = True
                F12Button.Enabled = True
                Exit Sub
            End If

            ' Setting DialogResult on a form shown with ShowDialog closes it and returns Cancel to
            ' the caller. The buttons stay disabled, so the Finally block skips the focus restore.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " + vbCrLf + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            F9Button.Enabled = True ' habilita o botao
            F12Button.Enabled = True ' habilita o botao
        Finally
            ' The buttons are enabled here only after a No answer or an error, and only then does
            ' focus go back to the saved control.
            If F9Button.Enabled = True Then
                Me.ActiveControl = ctrAux
                ctrAux.Focus()
                ctrAux.Select()
            End If
        End Try
    End Sub

#End Region

#Region "F12Button_Click"

    ''' <summary>
    ''' Print handler, also reached by the F12 key. It validates the fields, loads the label
    ''' settings, builds one table of label rows and sends it to the configured output.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oImpLay As ClassPrint.ImpLayLbl = Nothing
        ' Used only to format the emission date in the two-per-row layout.
        Dim WsData As New Auxiliares.Data

        Try
            ' verifica se pode clicar no botao
            If F12Button.Enabled = False Then
                Exit Sub
            Else

                ' começa a salvar
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' variaveis
                Dim dtInfo As DataTable = Nothing
                Dim iIniciarEm As Integer = 0
                Dim iTotalVolume As Integer = 0
                ' TryParse leaves 0 when the text is not numeric, and the checks below reject 0.
                Int32.TryParse(EditIniciarEm.Text.Trim, iIniciarEm)
                Int32.TryParse(EditTotalVolume.Text.Trim, iTotalVolume)

                ' valida transportador
                If TextBoxTransportador.Text.Trim = "" Then
                    TextBoxTransportador.Focus()
                    TextBoxTransportador.Select()
                    ' Each validation Throw goes to the Catch, which shows the message and
                    ' re-enables the buttons, with focus already on the bad field.
                    Throw New Exception("Campo [Transportador] Inválido !")
                End If

                ' valida iniciar em
                If iIniciarEm < 1 Then
                    EditIniciarEm.Focus()
                    EditIniciarEm.Select()
                    Throw New Exception("Campo [Iniciar em] Inválido !")
                End If

                ' valida total de volume
                If iTotalVolume < 1 OrElse iIniciarEm > iTotalVolume Then
                    ' The total must be at least 1 and not below the start. Start 3 with total 5
                    ' prints 3/5, 4/5 and 5/5; start 6 with total 5 is rejected.
                    EditTotalVolume.Focus()
                    EditTotalVolume.Select()
                    Throw New Exception("Campo [Volumes] Inválido !")
                End If

                ' carrega codigos das etiquetas
                Dim strEtiquetaCodigo As String = "705"
                Dim strDSC_TIPO_MODELO As String = "PPLA"
                ' The variables go in holding the defaults 705 and PPLA, and are used as VarInis
                ' leaves them, read against online.ini in the current directory.
                objINI.VarInis("Etiqueta Volume", "Codigo", strEtiquetaCodigo, System.IO.Path.Combine(CurDir(), "online.ini"), "RW")
                objINI.VarInis("Etiqueta Volume", "Tipo Modelo", strDSC_TIPO_MODELO, System.IO.Path.Combine(CurDir(), "online.ini"), "RW")
                ' Nothing becomes empty, and the result is trimmed and uppercased, so the model
                ' comparisons below ignore case and spacing from the ini file. An empty value is
                ' rejected.
                strEtiquetaCodigo = CStr(If(strEtiquetaCodigo Is Nothing, "", strEtiquetaCodigo)).Trim.ToUpper
                strDSC_TIPO_MODELO = CStr(If(strDSC_TIPO_MODELO Is Nothing, "", strDSC_TIPO_MODELO)).Trim.ToUpper
                If strEtiquetaCodigo = "" Then
                    Throw New Exception("Código da Etiqueta não Configurado !" + vbCrLf + "online.ini \ [Etiqueta Volume]")
                End If
                If strDSC_TIPO_MODELO = "" Then
                    Throw New Exception("Tipo/Modelo da Etiqueta não Configurado !" + vbCrLf + "online.ini \ [Etiqueta Volume]")
                End If

                ' PPLA and PPLB take one row per volume with QTD fixed at 1. Start 1 with total 3
                ' gives three rows whose DSC_VOLUME is 1/3, 2/3 and 3/3.
                If strDSC_TIPO_MODELO = "PPLA" OrElse strDSC_TIPO_MODELO = "PPLB" Then
                    dtInfo = New DataTable
                    ' dados da etiqueta
                    dtInfo.Columns.Add("NOME_FANTASIA")
                    dtInfo.Columns.Add("MUNICIPIO_CLIENTE")
                    dtInfo.Columns.Add("UF_CLIENTE")
                    dtInfo.Columns.Add("DSC_FANTASIA_TRANS")
                    dtInfo.Columns.Add("NRO_NOTA")
                    dtInfo.Columns.Add("DSC_VOLUME")
                    dtInfo.Columns.Add("QTD")
                    For iAux As Integer = iIniciarEm To iTotalVolume
                        ' linha
                        dtInfo.Rows.Add( _
                          odrInfo("NOME_FANTASIA").ToString, _
                          odrInfo("MUNICIPIO_CLIENTE").ToString, _
                          odrInfo("UF_CLIENTE").ToString, _
                          TextBoxTransportador.Text, _
                          odrInfo("NRO_NOTA").ToString, _
                          iAux.ToString + "/" + iTotalVolume.ToString, _
                          "1" _
                        )
                    Next
                    ' The printer object is created only in this branch, and only the PPLA and
                    ' PPLB calls below use it.
                    oImpLay = New ClassPrint.ImpLayLbl
                Else
                    ' Any other model puts two labels in each row. Columns ending in 1 and 2 hold
                    ' each label's recipient, note, volume, emission date (blank when DTA_EMISSAO
                    ' is empty), carrier and sender taken from drEmpresa.
                    dtInfo = New DataTable
                    ' dados da etiqueta
                    dtInfo.Columns.Add("NOME_CLIENTE1")
                    dtInfo.Columns.Add("DSC_ENDERECO1")
                    dtInfo.Columns.Add("DSC_BAIRRO1")
                    dtInfo.Columns.Add("NRO_CEP1")
                    dtInfo.Columns.Add("DSC_MUNICIPIO1")
                    dtInfo.Columns.Add("UF1")
                    dtInfo.Columns.Add("NRO_FISCAL1")
                    dtInfo.Columns.Add("NRO_VOLUME1")
                    dtInfo.Columns.Add("DTA_EMISSAO1")
                    dtInfo.Columns.Add("DSC_TRANSPORTE1")
                    dtInfo.Columns.Add("NOME_REMETENTE1")
                    dtInfo.Columns.Add("DSC_ENDERECO_REMETENTE1")
                    dtInfo.Columns.Add("DSC_BAIRRO_REMETENTE1")
                    dtInfo.Columns.Add("DSC_MUNICIPIO_REMETENTE1")
                    dtInfo.Columns.Add("UF_REMETENTE1")
                    dtInfo.Columns.Add("NRO_REMETENTE_CEP1")
                    dtInfo.Columns.Add("NOME_CLIENTE2")
                    dtInfo.Columns.Add("DSC_ENDERECO2")
                    dtInfo.Columns.Add("DSC_BAIRRO2")
                    dtInfo.Columns.Add("NRO_CEP2")
                    dtInfo.Columns.Add("DSC_MUNICIPIO2")
                    dtInfo.Columns.Add("UF2")
                    dtInfo.Columns.Add("NRO_FISCAL2")
                    dtInfo.Columns.Add("NRO_VOLUME2")
                    dtInfo.Columns.Add("DTA_EMISSAO2")
                    dtInfo.Columns.Add("DSC_TRANSPORTE2")
                    dtInfo.Columns.Add("NOME_REMETENTE2")
                    dtInfo.Columns.Add("DSC_ENDERECO_REMETENTE2")
                    dtInfo.Columns.Add("DSC_BAIRRO_REMETENTE2")
                    dtInfo.Columns.Add("DSC_MUNICIPIO_REMETENTE2")
                    dtInfo.Columns.Add("UF_REMETENTE2")
                    dtInfo.Columns.Add("NRO_REMETENTE_CEP2")
                    ' Each pass fills one row. When a next volume exists it also fills the second
                    ' label, so an odd count leaves a half-empty last row.
                    For iAux As Integer = iIniciarEm To iTotalVolume
                        ' linha
                        If iAux + 1 <= iTotalVolume Then
                            ' para 2 etiquetas com layout de 2x1, A4X1 e A4X2
                            dtInfo.Rows.Add( _
                              odrInfo("NOME_FANTASIA").ToString, _
                              odrInfo("ENDERECO_CLIENTE").ToString, _
                              odrInfo("BAIRRO_CLIENTE").ToString, _
                              odrInfo("CEP_CLIENTE").ToString, _
                              odrInfo("MUNICIPIO_CLIENTE").ToString, _
                              odrInfo("UF_CLIENTE").ToString, _
                              odrInfo("NRO_NOTA").ToString, _
                              iAux.ToString + "/" + iTotalVolume.ToString, _
                              If(odrInfo("DTA_EMISSAO").ToString <> "", WsData.DToC(CDate(odrInfo("DTA_EMISSAO"))), ""), _
                              TextBoxTransportador.Text, _
                              drEmpresa("DSC_FANTASIA").ToString, _
                              drEmpresa("DSC_ENDERECO").ToString, _
                              drEmpresa("DSC_BAIRRO").ToString, _
                              drEmpresa("DSC_MUNICIPIO").ToString, _
                              drEmpresa("UF").ToString, _
                              drEmpresa("NRO_CEP").ToString, _
                              odrInfo("NOME_FANTASIA").ToString, _
                              odrInfo("ENDERECO_CLIENTE").ToString, _
                              odrInfo("BAIRRO_CLIENTE").ToString, _
                              odrInfo("CEP_CLIENTE").ToString, _
                              odrInfo("MUNICIPIO_CLIENTE").ToString, _
                              odrInfo("UF_CLIENTE").ToString, _
                              odrInfo("NRO_NOTA").ToString, _
                              (iAux + 1).ToString + "/" + iTotalVolume.ToString, _
                              If(odrInfo("DTA_EMISSAO").ToString <> "", WsData.DToC(CDate(odrInfo("DTA_EMISSAO"))), ""), _
                              TextBoxTransportador.Text, _
                              drEmpresa("DSC_FANTASIA").ToString, _
                              drEmpresa("DSC_ENDERECO").ToString, _
                              drEmpresa("DSC_BAIRRO").ToString, _
                              drEmpresa("DSC_MUNICIPIO").ToString, _
                              drEmpresa("UF").ToString, _
                              drEmpresa("NRO_CEP").ToString _
                            )
                            ' Raising the loop variable inside the body makes Next skip the volume
                            ' just placed in the second label. Start 1 with total 5 gives rows
                            ' (1/5, 2/5), (3/5, 4/5) and (5/5, blank).
                            iAux = iAux + 1
                        Else
                            ' para so 1 etiqueta com layout de 2x1, A4X1 e A4X2
                            dtInfo.Rows.Add( _
                              odrInfo("NOME_FANTASIA").ToString, _
                              odrInfo("ENDERECO_CLIENTE").ToString, _
                              odrInfo("BAIRRO_CLIENTE").ToString, _
                              odrInfo("CEP_CLIENTE").ToString, _
                              odrInfo("MUNICIPIO_CLIENTE").ToString, _
                              odrInfo("UF_CLIENTE").ToString, _
                              odrInfo("NRO_NOTA").ToString, _
                              iAux.ToString + "/" + iTotalVolume.ToString, _
                              If(odrInfo("DTA_EMISSAO").ToString <> "", WsData.DToC(CDate(odrInfo("DTA_EMISSAO"))), ""), _
                              TextBoxTransportador.Text, _
                              drEmpresa("DSC_FANTASIA"), _
                              drEmpresa("DSC_ENDERECO"), _
                              drEmpresa("DSC_BAIRRO"), _
                              drEmpresa("DSC_MUNICIPIO"), _
                              drEmpresa("UF"), _
                              drEmpresa("NRO_CEP"), _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty, _
                              String.Empty _
                            )
                        End If
                    Next
                End If

                ' 90 x 60 mm OK
                If strDSC_TIPO_MODELO = "PPLA" Then
                    ' The table, the label code and tc_None go to the printer routine that matches
                    ' the model. A model other than PPLA, PPLB or WINDOWS builds the table but
                    ' sends nothing.
                    oImpLay.Ppla_Sem_Barra(Me, dtInfo, strEtiquetaCodigo, Auxiliares.Auxiliar.TipoConexao.tc_None)

                    ' 100 x 70 mm OK
                ElseIf strDSC_TIPO_MODELO = "PPLB" Then
                    oImpLay.Pplb_Sem_Barra(Me, dtInfo, strEtiquetaCodigo, Auxiliares.Auxiliar.TipoConexao.tc_None)

                    ' 100 x 100 mm OK
                ElseIf strDSC_TIPO_MODELO = "WINDOWS" Then
                    ' apresente form de impressao
                    With New ClassPrint.FormPrint
                        ' The print form opens maximized and modal, with a logo path in the
                        ' current directory, the label table and the label code.
                        ._sImg = CurDir() + "\" + "LogoLoja.jpg"
                        .dtEtiqueta = dtInfo
                        .iEtiqueta = strEtiquetaCodigo
                        .WindowState = FormWindowState.Maximized
                        .ShowDialog(Me)
                    End With

                End If

                ' Re-enabling after output lets the user print another batch; the form stays open
                ' unless _bCheckout is set.
                F9Button.Enabled = True ' habilita o botao
                F12Button.Enabled = True ' habilita o botao

            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " + vbCrLf + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            F9Button.Enabled = True ' habilita o botao
            F12Button.Enabled = True ' habilita o botao
        Finally
            ' verifica se deve sair do sistema
            If _bCheckout Then
                ' Because it runs in Finally, the form also closes after a validation error once
                ' the message box is dismissed.
                Sair()
            End If
        End Try
    End Sub

#End Region

#Region "FormImpEtqNFeVolume_Activated"

    ''' <summary>
    ''' Activated fires on every activation. The first one does the setup, and later ones bring the
    ''' form back to focus when it lacks it.
    ''' </summary>
    Private Sub FormImpEtqNFeVolume_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not bShow Then
            bShow = True
            ' DoEvents lets pending painting finish before the controls are changed.
            Application.DoEvents()

            ' sem borda
            For Each ctrAux As Control In Me.Controls
                If TypeOf ctrAux Is ComboBox OrElse TypeOf ctrAux Is Button Then
                    ' Only direct children of the form are visited, so combo boxes and buttons
                    ' inside containers do not get this message.
                    clsWin32.SendMessage(ctrAux.Handle, &H128, clsWin32.MakeParam(2, 1), 0)
                End If
            Next

            ' coloca em destaque o primeiro controle
            If Me.ActiveControl IsNot Nothing AndAlso TextBoxTransportador.Text.Trim <> "" Then
                ' When a carrier is already filled in, focus goes straight to the start field;
                ' otherwise focus is left where it was.
                EditIniciarEm.Focus()
                EditIniciarEm.Select()
            End If

        ElseIf Not Focused Then
            Application.DoEvents()
            Activate()
            Focus()
        End If
    End Sub

#End Region

#Region "FormImpEtqNFeVolume_Load"

    Private Sub FormImpEtqNFeVolume_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Reset so the first Activated after this Load runs its setup again.
            bShow = False

            ' carrega dados do pk
            If odrInfo Is Nothing Then
                ' The Catch shows this message and closes the form, so the form never appears
                ' without data.
                Throw New Exception("Dados não Informados !")
            End If

            ' carrega dados do transportador
            TextBoxTransportador.Text = odrInfo("DSC_FANTASIA_TRANS").ToString.Trim
            EditIniciarEm.Text = "1"
            ' The start is always 1, and the total is the row's QTA_TRANS formatted with zero
            ' decimals.
            EditTotalVolume.Text = objAUX.FormatDec(odrInfo("QTA_TRANS").ToString, 0, True)

            ' desbloqueia se o transportador estiver vazio
            If TextBoxTransportador.Text = "" Then
                TextBoxTransportador.BackColor = Me.EditIniciarEm.BackColor
                TextBoxTransportador.ForeColor = Me.EditIniciarEm.ForeColor
                TextBoxTransportador.ReadOnly = False
                TextBoxTransportador.TextAlign = HorizontalAlignment.Left
                TextBoxTransportador.CharacterCasing = CharacterCasing.Upper
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "FormImpEtqNFeVolume_Load: " + vbCrLf + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Me.Close()
        End Try
    End Sub

#End Region

#Region "Sair"

    ''' <summary>
    ''' Closing is wrapped so that an error raised while closing is shown in a message box and does
    ''' not leave F12's Finally block.
    ''' </summary>
    Private Sub Sair()
        Try
            ' sai do formulario
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

#End Region

#Region "FormImpEtqNFeVolume_KeyDown"

    ''' <summary>
    ''' KeyPreview makes the form see keys before its controls. Only keys pressed without Shift,
    ''' Ctrl or Alt are handled.
    ''' </summary>
    Private Sub FormImpEtqNFeVolume_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Modifiers = Keys.None Then

            Select Case e.KeyCode

                Case Keys.Enter

                    ' verifica se tem um botao selecionado
                    If sender.GetType IsNot Me.GetType OrElse CType(sender, Form).ActiveControl.GetType Is GetType(Button) Then
                        Exit Sub
                    End If

                    ' marca tratado
                    e.Handled = True
                    e.SuppressKeyPress = True

                    ' verifica se e o ultimo campo
                    If CType(sender, Form).ActiveControl Is EditTotalVolume Then

                        ' foca o F12
                        F12Button.Focus()
                        F12Button.Select()
                        Exit Sub

                    End If

                    ' tabula
                    SelectNextControl(Me.ActiveControl, True, True, True, True)

                Case Keys.Escape

                    ' marca tratado
                    e.Handled = True

                Case Keys.F9

                    ' aciona o F9
                    F9Button_Click(sender, New System.EventArgs)

                Case Keys.F12

                    ' aciona o F12
                    F12Button_Click(sender, New System.EventArgs)

            End Select
        End If
    End Sub

#End Region

#Region "OnKeyPress"

    ''' <summary>
    ''' Swallows the Return and Escape characters for every control except buttons, and for a rich
    ''' text box only when it is blank. A rich text box with text keeps them for its own editing.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If e.KeyChar = Convert.ToChar(Keys.Return) OrElse e.KeyChar = Convert.ToChar(Keys.Escape) Then

            ' verifica se nao e o botao
            If Me.ActiveControl.GetType IsNot GetType(Button) AndAlso _
               Me.ActiveControl.GetType IsNot GetType(RichTextBox) Then

                ' marca tratado
                e.Handled = True

            ElseIf Me.ActiveControl.GetType Is GetType(RichTextBox) AndAlso _
               CType(Me.ActiveControl, RichTextBox).Text.Trim = String.Empty Then

                ' marca tratado
                e.Handled = True

            End If

        End If

        ' The base handler always runs, so KeyPress subscribers still see the event with its
        ' Handled flag set.
        MyBase.OnKeyPress(e)
    End Sub

#End Region
End Class
