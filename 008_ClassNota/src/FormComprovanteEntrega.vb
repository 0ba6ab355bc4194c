' Runs a two-step screen for NF-e delivery-proof events. First the user picks a series and note
' number and the note is looked up. Then either a delivery record (document, name, coordinates,
' date/time, time zone and an attached file) is sent, or a record already sent is cancelled.
' ComboBoxNroSerie.Enabled marks the step: Habilitar flips it, IniciarTela returns to the lookup
' step, and both F9Button_Click and F12Button_Click branch on it. The found row stays in odrNFe,
' where the send and cancel functions read it through GetFieldDados before updating the note over
' the shared oComando connection.
Option Explicit On
Option Strict Off

Imports Almevik.ProPublicas
Imports Auxiliares.FuncoesGlobais
Imports Conexao
Imports Auxiliares
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms

Imports Auxiliares.clsWin32
Imports System.Runtime.InteropServices
Imports ZenreRa
Imports Almevik


Public Class FormComprovanteEntrega

    ''' <summary>
    ''' Rows of terminals used by the Load handler to fill the series combo; each row needs
    ''' nro_serie, dsc_terminal and cod_terminal, and the caller must set this before the form
    ''' loads, or the loop throws and the form closes.
    ''' </summary>
    Public dtTerminais As DataTable
    ''' <summary>
    ''' Terminal code of this station: the Load handler preselects the combo item whose cod_terminal
    ''' matches it, and it keys the saved attachment folder and the send request; it must not be
    ''' Nothing, since Load calls Trim on it.
    ''' </summary>
    Public sTerminal As String

    ''' <summary>
    ''' Handed to IniciaShow and FechaShowAndNull around every slow step; each Finally in this class
    ''' closes it again, so an exception never leaves it open.
    ''' </summary>
    Private oMSG As FrmShowAlert
    ''' <summary>
    ''' One command object shared by lookup, send and cancel; its Connection is filled by
    ''' VerDadosInicial and released in the Finally blocks of F12Button_Click and the Load handler.
    ''' </summary>
    Private oComando As GenericCommand
    ''' <summary>
    ''' Created lazily on the first lookup in F12Button_Click; DesenharTela, EnviarComprovante and
    ''' CancelarComprovante all use it, so they can only run after that point.
    ''' </summary>
    Private oAdo As Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' The note row chosen by DesenharTela; it is cleared at the start of each lookup and read only
    ''' through GetFieldDados.
    ''' </summary>
    Private odrNFe As DataRow
    ''' <summary>
    ''' Set on the first Shown, so the work in OnShown happens once per form instance.
    ''' </summary>
    Private bShow As Boolean = False

    ''' <summary>
    ''' Folder the file dialog opens in; the Load handler fills it from configuration, and
    ''' ButtonAnexar_Click replaces it with the folder of the last chosen file.
    ''' </summary>
    Private sPastaAnexo As String
    ''' <summary>
    ''' Whole attached file as Base64 text, sent as hashEntrega; an empty string means no
    ''' attachment, which F12Button_Click rejects.
    ''' </summary>
    Private sFileAnexo64 As String

#Region "  FORM  "

    Public Sub New()
        InitializeComponent()

        ' KeyPreview lets FormComprovanteEntrega_KeyDown see Enter and the function keys before
        ' the focused control gets them.
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Comprovante de Entrega"
        ' Fixes the minimum size to the size the designer gave, so the form can grow but never
        ' shrink below its layout.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True

        ' Only direct children of the form are visited, and the type test matches TextBox and
        ' ComboBox exactly, so derived controls and controls inside containers keep their own
        ' casing and style.
        For Each oControl As Control In Me.Controls
            If oControl.GetType Is GetType(TextBox) Then
                CType(oControl, TextBox).CharacterCasing = CharacterCasing.Upper
            ElseIf oControl.GetType Is GetType(ComboBox) Then
                CType(oControl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            End If
        Next

        ' The note number is typed as text up to 15 characters; F12Button_Click later parses it as
        ' an Integer, so non-numeric or too-large input throws there and is reported by its Catch.
        Me.TEditNroNota.MaxLength = 15
        Me.TEditNroNota.InputType = ZenreRa.TEdit._ITipo.Texto
        ' Inputs are capped at 14 digits, and F12Button_Click parses the value as a Long, which
        ' holds any 14-digit number.
        Me.TEditDocumento.MaxLength = 14
        Me.TEditDocumento.InputType = ZenreRa.TEdit._ITipo.Inteiro

        ' Read-only and colored like the form, so it only shows the attached file name; the file
        ' content itself is kept in sFileAnexo64.
        Me.TextBoxAnexo.BackColor = Me.BackColor
        Me.TextBoxAnexo.ForeColor = Color.Maroon
        Me.TextBoxAnexo.ReadOnly = True

        ' With Top and no Left or Right anchor, each input keeps its relative horizontal place as
        ' the form widens, and the whole block stays roughly centered.
        Me.LabelNroSerie.Anchor = AnchorStyles.Top
        Me.ComboBoxNroSerie.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelNroNota.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditNroNota.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelDocumento.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditDocumento.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelNome.Anchor = Me.LabelNroSerie.Anchor
        Me.TextBoxNome.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelLatitude.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditLatitude.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelLongitude.Anchor = Me.LabelNroSerie.Anchor
        Me.TEditLongitude.Anchor = Me.LabelNroSerie.Anchor
        Me.LabeldhEntrega.Anchor = Me.LabelNroSerie.Anchor
        Me.MaskedTextBoxdhEntrega.Anchor = Me.LabelNroSerie.Anchor
        Me.LabelFusoEntrega.Anchor = Me.LabelNroSerie.Anchor
        Me.MaskedTextBoxFusoEntrega.Anchor = Me.LabelNroSerie.Anchor
        Me.ButtonAnexar.Anchor = Me.LabelNroSerie.Anchor
        Me.TextBoxAnexo.Anchor = Me.LabelNroSerie.Anchor

        Me.TextBoxNome.CharacterCasing = CharacterCasing.Upper

        ' The frame lines stretch with the form, while the two buttons follow the bottom edge.
        Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        Me.lblMiddleLineTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Catches the system Minimize command and hands it to objAUX.MostrarDesktop; it returns
    ''' without calling the base, so the form is not minimized the usual way. All other messages go
    ''' to the base.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &H112 'WM_SYSCOMMAND
                Select Case m.WParam.ToInt32()
                    Case &HF020 'SC_MINIMIZE
                        objAUX.MostrarDesktop()
                        Exit Sub
                End Select
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' The base OnShown, and with it any Shown handlers, runs only on the first show because of
    ''' bShow. The WM_UPDATEUISTATE message is sent to the series combo at that time only.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        If Not bShow Then
            Me.bShow = True
            SendMessage(Me.ComboBoxNroSerie.Handle, &H128UI, MakeParam(2, 1), 0) 'WM_UPDATEUISTATE
            MyBase.OnShown(e)
        End If
    End Sub

    ''' <summary>
    ''' Adds the CS_NOCLOSE class style, which disables the title-bar close button. Leaving the form
    ''' then goes through F9, which asks first.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H200 'CS_NOCLOSE
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' F9 is a back key. In the entry step it offers to drop the current note and return to lookup.
    ''' In the lookup step it offers to close the form. Both buttons are disabled during the dialog
    ''' so a second click or key cannot start another run.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Dim oControle As Control
        Try
            ' The F9 key in FormComprovanteEntrega_KeyDown calls this handler directly, so this
            ' check is what stops a re-entry while the first run is still showing its dialog.
            If Not Me.F9Button.Enabled Then Exit Sub
            oControle = Me.ActiveControl
            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False
            ' A disabled series combo means a note is loaded and the delivery fields are in use.
            If Not Me.ComboBoxNroSerie.Enabled Then

                If MessageBox.Show(Me, "Abandonar Emissão do Comprovante ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    IniciarTela()
                End If

                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True

            Else

                If MessageBox.Show(Me, "Abandonar Emissão ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Me.Close()
                Else
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                    ' Focus goes back to the control that was active before the question, so the
                    ' user can continue where they were.
                    Me.ActiveControl = oControle
                    oControle.Focus()
                    oControle.Select()
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' F12 moves the process forward. In the lookup step it connects, finds the note, and then
    ''' either offers to cancel a delivery proof already sent or opens the delivery fields. In the
    ''' entry step it checks every field, sends the event, and on success returns to lookup.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oControle As Control

        Dim oServer As Conexao.Util.Server = Nothing
        Dim eTipoConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL

        Try
            ' Guards against re-entry in the same way as F9, because the Enter and F12 keys call
            ' this handler directly.
            If Not Me.F12Button.Enabled Then Exit Sub
            oControle = Me.ActiveControl

            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            If Me.ComboBoxNroSerie.Enabled Then

                ' The default text "0" from IniciarTela fails this check. Empty or non-numeric
                ' text makes Integer.Parse throw, and the Catch below shows the error instead.
                If Integer.Parse(TEditNroNota.Text.Trim) <= 0 Then
                    TEditNroNota.Focus() : TEditNroNota.Select()
                    Throw New Exception("Número da Nota Inválido !")
                End If

                ' Combo items end with a tab and "(L)" or "(O)", as built in the Load handler.
                ' "(O)" selects the online connection, and anything else stays local.
                If objSTR.RetString(Me.ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                    eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_ONLINE
                End If

                ' oAdo is created once and reused. It must exist before DesenharTela runs, because
                ' that function reads through it.
                If Me.oAdo Is Nothing Then Me.oAdo = New Conexao.ADOSeven.GenericSql
                Auxiliares.Auxiliar.IniciaShow(oMSG, "Conectando a Base de Dados" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")",
                                               Me, 0, True)
                With oComando
                    ' Opens the connection into oComando.Connection. On failure the thrown message
                    ' names the connection type, and the Finally below still disconnects.
                    If Not ProPublicas.VerDadosInicial(Nothing, oServer, .Connection, False, False, ProPublicas.sCodLoja, False, False, False, eTipoConexao, False) Then
                        Throw New Exception("Erro ao Conectar na Base de Dados !" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")")
                    End If
                End With
                Auxiliares.Auxiliar.FechaShowAndNull(oMSG)

                If Me.DesenharTela Then
                    ' A non-empty protocol on the found note means a delivery proof was already
                    ' sent. The only action offered then is to cancel it. After a successful
                    ' cancel the screen resets, and after No the focus returns to the note number.
                    If GetFieldDados("nro_protocolo_comprovante").ToString.Trim <> "" Then
                        If MessageBox.Show(Me, "Comprovante já Entregue !" & vbNewLine & "Deseja Cancelar a Entrega do Comprovante ?",
                                           "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Me.TEditNroNota.Focus() : Me.TEditNroNota.Select()
                        ElseIf Me.CancelarComprovante Then
                            IniciarTela()
                        End If

                    Else
                        ' Switches to the entry step: the lookup inputs are locked and the
                        ' delivery inputs opened. odrNFe now holds the row that EnviarComprovante
                        ' will read.
                        Me.Habilitar(False)
                        Me.TEditDocumento.Focus() : Me.TEditDocumento.Select()

                    End If
                End If
            Else
                ' Every check runs, so the user sees all errors in one message. oControleAtivo
                ' keeps only the first failing control, which then takes focus.
                Dim oControleAtivo As Control = Nothing
                Dim iValor As Long
                Dim sMsgErro As String

                sMsgErro = ""

                If Not Long.TryParse(Me.TEditDocumento.Text.Trim, iValor) OrElse iValor <= 0 Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Número do Documento Inválido !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.TEditDocumento, oControleAtivo)
                End If

                If Me.TextBoxNome.Text.Trim = "" Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Nome Inválido !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.TextBoxNome, oControleAtivo)
                End If

                ' The reset value "0,0000" parses to zero, so untouched coordinates are rejected.
                ' Text that cannot be parsed throws and ends in the Catch instead of being added
                ' to the list.
                If Double.Parse(Me.TEditLatitude.Text.Trim) = 0 Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Latitude Inválida !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.TEditLatitude, oControleAtivo)
                End If

                If Double.Parse(Me.TEditLongitude.Text.Trim) = 0 Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Longitude Inválida !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.TEditLongitude, oControleAtivo)
                End If

                If objDATA.CToST(Me.MaskedTextBoxdhEntrega.Text) = "" Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Data/Hora de Entrega Inválida !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.MaskedTextBoxdhEntrega, oControleAtivo)
                End If

                ' This needs at least two characters other than colons. For example "-3:" leaves
                ' "-3" and passes, while ":" or "3" alone is rejected.
                If Me.MaskedTextBoxFusoEntrega.Text.Trim.Replace(":", "").Count < 2 Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Fuso Horário de Entrega Inválida !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.MaskedTextBoxFusoEntrega, oControleAtivo)
                End If
                ' The time zone is normalized before sending even when other checks failed, so the
                ' user sees the adjusted value in the field.
                Me.MaskedTextBoxFusoEntrega.Text = Me.AjustarFuso(Me.MaskedTextBoxFusoEntrega.Text)

                If Me.sFileAnexo64 = "" Then
                    sMsgErro &= If(sMsgErro <> "", vbNewLine, "") & "Necessário Informar uma Imagem !"
                    oControleAtivo = If(oControleAtivo Is Nothing, Me.ButtonAnexar, oControleAtivo)
                End If

                If sMsgErro = "" Then
                    ' After a successful send the screen resets to lookup. If EnviarEvento returns
                    ' False, the delivery fields stay filled and focus goes to the document, so
                    ' the user can try again.
                    If Me.EnviarComprovante Then
                        IniciarTela()
                    Else
                        oControleAtivo = If(oControleAtivo Is Nothing, Me.TEditDocumento, oControleAtivo)
                    End If
                Else
                    MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                If oControleAtivo IsNot Nothing Then
                    oControleAtivo.Focus()
                    oControleAtivo.Select()
                End If
            End If

            ' The buttons are re-enabled only here on the normal path and in the Catch, so any
            ' exception still leaves the form usable.
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True


        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        Finally
            ' oAdo is created before the first lookup connects, so before that there is nothing to disconnect.
            ' This also covers the connection opened by EnviarComprovante or CancelarComprovante.
            If Me.oAdo IsNot Nothing AndAlso Me.oComando IsNot Nothing AndAlso Me.oComando.Connection IsNot Nothing Then
                With oComando
                    Me.oAdo.GenericDisconnect(.Connection)
                End With
            End If
            Auxiliares.Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches one file by reading all its bytes into Base64, with no size or type check.
    ''' Cancelling the dialog while a file is attached offers to clear it instead.
    ''' </summary>
    Private Sub ButtonAnexar_Click(sender As Object, e As EventArgs) Handles ButtonAnexar.Click
        Dim odlgOpen As New OpenFileDialog
        Try

            odlgOpen.Title = "Arquivo Imagem Entrega"
            odlgOpen.Filter = "Arquivo Imagem Todos|*.*"
            odlgOpen.FilterIndex = 0
            odlgOpen.RestoreDirectory = True
            odlgOpen.AddExtension = False
            odlgOpen.CheckFileExists = True
            odlgOpen.CheckPathExists = True
            odlgOpen.Multiselect = False
            odlgOpen.InitialDirectory = Me.sPastaAnexo
            odlgOpen.FileName = ""

            ' Checking the file name as well as the dialog result means only a real selection
            ' replaces the current attachment.
            If odlgOpen.ShowDialog(Me) <> Windows.Forms.DialogResult.Cancel AndAlso odlgOpen.FileName <> String.Empty Then
                Auxiliar.IniciaShow(oMSG, "Aguarde, Validando Imagem !", Me, 0, True)

                Dim data As Byte() = File.ReadAllBytes(odlgOpen.FileName)
                Me.sFileAnexo64 = Convert.ToBase64String(data)
                Me.TextBoxAnexo.Text = Path.GetFileName(odlgOpen.FileName)
                Me.sPastaAnexo = Path.GetDirectoryName(odlgOpen.FileName)

                ' Saves the folder of the chosen file to the terminal's configuration, so the next
                ' dialog opens there, in this session and in the next one.
                ProPublicas.Configuracao(Me, "NOTA FISCAL", "Path IMG Comprovantes", Me.sPastaAnexo, Almevik.ProPublicas.ConfiguracaoEnum.CanaisTerminais, Me.sTerminal, sCodLoja, Auxiliares.Auxiliar.TipoConexao.CONEXAO_ONLINE, "W")

            Else
                If Me.sFileAnexo64 <> "" Then
                    If MessageBox.Show(Me, "Limpar Anexo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        Me.TextBoxAnexo.Text = ""
                        Me.sFileAnexo64 = ""

                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, "ButtonAnexar_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form once. The command object and an empty attachment must exist before
    ''' IniciarTela and the later handlers run. The combo is then filled from dtTerminais, an online
    ''' series is added when VerBancos returns False, and the attachment folder is resolved and
    ''' created. Any failure is shown and the form closes.
    ''' </summary>
    Private Sub FormComprovanteEntrega_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.oComando = New GenericCommand
            Me.sFileAnexo64 = ""

            Auxiliar.IniciaShow(oMSG, "Aguarde, Verificando Configurações !", Me, 0, True)

            IniciarTela()
            Me.ComboBoxNroSerie.Items.Clear()
            ' Widened by 100 because each description is padded to 100 characters, so the
            ' drop-down can show the tab and its suffix.
            Me.ComboBoxNroSerie.DropDownWidth = Me.ComboBoxNroSerie.DropDownWidth + 100

            Dim sItem As String
            For Each dr As DataRow In dtTerminais.Rows
                ' Builds "series - description<TAB>(L)". For example, series 5 gives "  5 - "
                ' followed by the padded description. Later code splits the text on "-" and on the
                ' tab to get the series and the connection type.
                sItem = dr("nro_serie").ToString.PadLeft(3) & " - " & dr("dsc_terminal").ToString.PadRight(100) & vbTab & "(L)"
                Me.ComboBoxNroSerie.Items.Add(sItem)

                ' If several terminals match sTerminal, the last one stays selected. If none
                ' matches, the combo has no selection, and the series parse in F12Button_Click
                ' will fail.
                If dr("cod_terminal").ToString.Trim = Me.sTerminal.Trim Then
                    Me.ComboBoxNroSerie.SelectedIndex = Me.ComboBoxNroSerie.Items.Count - 1
                End If
            Next

            If Not ProPublicas.VerBancos() Then
                Dim sSerie As String = ""
                Almevik.ProPublicas.Configuracao(Me, "Convenio", "SERIE", sSerie, ConfiguracaoEnum.CanaisLoja, String.Empty, Almevik.ProPublicas.sCodLoja,
                                                    Auxiliar.TipoConexao.CONEXAO_ONLINE, "R")

                ' Appending "" turns a Nothing returned by the configuration call into an empty
                ' string, so the Trim below cannot throw.
                sSerie = sSerie & ""

                sSerie = sSerie.Trim
                ' Added with an "(O)" suffix, so every lookup, send and cancel on this series uses
                ' the online connection.
                If sSerie <> "" Then Me.ComboBoxNroSerie.Items.Add(sSerie.PadLeft(3) & " - " & "Escritório/NFe Avulsas".PadRight(100) & vbTab & "(O)")
            End If

            ' This default relative folder applies unless the configuration call replaces it.
            Me.sPastaAnexo = "imagem\comprovante\nfe"
            ProPublicas.Configuracao(Me, "NOTA FISCAL", "Path IMG Comprovantes", Me.sPastaAnexo, Almevik.ProPublicas.ConfiguracaoEnum.CanaisTerminais, Me.sTerminal, sCodLoja, Auxiliares.Auxiliar.TipoConexao.CONEXAO_ONLINE, "RW")

            Me.sPastaAnexo = Me.sPastaAnexo & ""
            Me.sPastaAnexo = Me.sPastaAnexo.Trim
            If Me.sPastaAnexo <> "" Then
                ' Taken whole, as Mono maps a backslashed path onto folders only from the root: a relative one
                ' became one folder named with its backslashes, and the dialog's file in it was not found.
                Me.sPastaAnexo = Path.GetFullPath(Me.sPastaAnexo)
                ' The folder is created so the file dialog can open there on first use.
                If Not Directory.Exists(Me.sPastaAnexo) Then
                    Directory.CreateDirectory(Me.sPastaAnexo)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "FormComprovanteEntrega: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
            ' This disconnect runs only when oAdo was created first. Load never creates it, so
            ' here the block runs only when the form is reused after a lookup.
            If Me.oAdo IsNot Nothing AndAlso Me.oComando IsNot Nothing AndAlso Me.oComando.Connection IsNot Nothing Then
                With oComando
                    Me.oAdo.GenericDisconnect(.Connection)
                End With
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Puts a time zone into the form sign, two hour digits, colon, two minute digits. A missing
    ''' sign becomes "-", and a bare sign becomes "+00". For example, "3:0" gives "-03:00", "+:30"
    ''' gives "+00:30" and "-3:5" gives "-03:05". Empty hours stay empty, so ":30" gives ":30". The
    ''' text must contain a colon, or the minute lookup throws.
    ''' </summary>
    Private Function AjustarFuso(sFuso As String) As String
        Dim sSinal As String
        Dim sHoras As String

        sFuso = sFuso & ""
        sFuso = sFuso.Trim

        sHoras = sFuso.Split(New Char() {CChar(":")})(0).Trim()
        If sHoras.Trim <> "" Then
            sSinal = sHoras.Substring(0, 1)
            If sSinal = "-" OrElse sSinal = "+" Then
                ' The only character is the sign, so there are no hour digits. The sign is forced
                ' to "+", and the padding below turns the empty hours into "00".
                If sHoras.Count = 1 Then
                    sSinal = "+" : sHoras = ""
                Else
                    sHoras = sHoras.Substring(1).Trim()
                End If
            Else
                sSinal = "-"

            End If

            sHoras = sSinal & sHoras.PadLeft(2, "0"c)
        End If

        Dim sMinuto As String = sFuso.Split(New Char() {CChar(":")})(1).Trim().PadLeft(2, "0"c)
        sFuso = sHoras & ":" & sMinuto

        Return sFuso
    End Function

    ''' <summary>
    ''' Handles keys only when no modifier is held. Enter in the note number starts the lookup, and
    ''' Enter elsewhere moves to the next control. Escape and F2 are swallowed, F9 goes back and F12
    ''' goes forward.
    ''' </summary>
    Private Sub FormComprovanteEntrega_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Modifiers = Keys.None Then ' Verifica se há outras teclas pressionadas

            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True

                    Dim oControle As Control = Me.ActiveControl
                    e.SuppressKeyPress = True

                    ' Enter on the note number acts as F12. The button is selected first so focus
                    ' leaves the text box, and the handler does not use its e argument, so passing
                    ' Nothing is harmless.
                    If oControle Is TEditNroNota Then
                        F12Button.Select()
                        F12Button_Click(sender, Nothing)
                    Else
                        ' The arguments are forward, tab-stop controls only, nested controls
                        ' included, and wrap past the last control back to the first.
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If

                Case Keys.Escape
                    e.Handled = True

                Case Keys.F2
                    e.Handled = True

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)


                Case Keys.F12
                    ' Jumps to the label below, which runs the same F12 handler as the button.
                    GoTo ETR

            End Select

        End If

        Exit Sub

ETR:
        F12Button_Click(sender, New System.EventArgs)
    End Sub

#End Region

#Region "FUNCOES"

    ''' <summary>
    ''' Sends a cancel event for the delivery proof of the loaded note. On success it reconnects and
    ''' runs the same update as sending, but with an empty protocol, which frees the note for a new
    ''' proof. It returns False, without a message, when EnviarEvento returns False. Errors are
    ''' re-thrown with the function name, for F12Button_Click to show.
    ''' </summary>
    Private Function CancelarComprovante() As Boolean
        Dim objEvento As Invoicy.EnvioEvento

        Dim oServer As Conexao.Util.Server = Nothing
        Dim strParam As ClassPublicas.strResposta
        Dim eTipoConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL

        Dim bRetorno As Boolean = False

        Try
            Auxiliares.Auxiliar.IniciaShow(oMSG, "Enviando Cancelamento do Comprovante de Entregue !", Me, 0, True)

            objEvento = New Invoicy.EnvioEvento()
            objEvento.Evento = New Invoicy.EnvioEventoEvento()
            objEvento.Evento.EveInf = New Invoicy.EnvioEventoEventoEveInf()
            objEvento.Evento.EveInf.Evedet = New Invoicy.EnvioEventoEventoEveInfEvedet()
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega = New Invoicy.EnvioEventoEventoEveInfEvedetComprovanteEntrega()

            Dim sSql As String
            Dim sSerie As String
            Dim sEvenSeq As String

            sSql = "" : sSerie = ""

            ' The connection type is taken from the combo suffix, the same way as in
            ' F12Button_Click, so the update goes to the same base the note was read from.
            If objSTR.RetString(Me.ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_ONLINE
            End If
            ' Takes the text before "-" and parses it, so "  5" becomes "5". This matches the
            ' series in the sequence key written by EnviarComprovante.
            sSerie = objSTR.RetString(Me.ComboBoxNroSerie.Text, "-", 1).Trim
            sSerie = Integer.Parse(sSerie).ToString
            objEvento.Evento.NtfCnpjEmissor = drEmpresa("nro_cnpj").ToString.Trim
            objEvento.Evento.ChaAcesso = GetFieldDados("key_eletronica").ToString
            objEvento.Evento.NtfNumero = TEditNroNota.Text
            objEvento.Evento.NtfSerie = sSerie

            sEvenSeq = ""
            ' The key is "<note>_<series>" in NOTAS.INI in the current directory, such as "123_5".
            ' The stored value is used as is, or "1" when missing, and the cancel never writes it
            ' back.
            objINI.VarIni("NFE Eventos Comprovantes", objEvento.Evento.NtfNumero & "_" & objEvento.Evento.NtfSerie, sEvenSeq, Path.Combine(CurDir, "NOTAS.INI"), "R")
            sEvenSeq = sEvenSeq & ""
            sEvenSeq = sEvenSeq.Trim
            If sEvenSeq = "" Then sEvenSeq = "1"


            objEvento.Evento.EveInf.EveTp = "110131"    'cancelamento
            objEvento.Evento.EveInf.EvenSeq = sEvenSeq
            objEvento.Evento.EveInf.Evedet.EveDesc = "Cancelamento do Comprovante de Entrega da NF-e"

            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.tpAutor = CByte("1")
            ' The protocol saved on the note when the proof was sent must be numeric. CULng throws
            ' on anything else, and that error ends in the Catch.
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.nProtCE = CULng(Me.GetFieldDados("nro_protocolo_comprovante").ToString)

            strParam = New ClassPublicas.strResposta
            strParam.sCodTerminal = Me.sTerminal

            If clsInvoicy.EnviarEvento(Me.oMSG, objEvento, strParam, "canc") Then

                sSql = ClassComando.UpdateNotaComprovante()

                Auxiliar.IniciaShow(oMSG, "Conectando a Base de Dados" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")",
                               Me, 0, True)
                With oComando
                    If Not ProPublicas.VerDadosInicial(Nothing, oServer, .Connection, False, False, ProPublicas.sCodLoja, False, False, False, eTipoConexao, False) Then
                        Throw New Exception("Erro ao Conectar na Base de Dados !" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")")
                    End If
                End With


                Auxiliar.IniciaShow(oMSG, "Atualizando Informações da NFe !" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")", Me, 0, True)
                oComando.Parameters.Clear()
                oComando.CommandText = sSql

                oComando.CommandText = oComando.CommandText.Parametro("codloja", Almevik.ProPublicas.sCodLoja, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("nroserie", GetFieldDados("nro_serie").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("nronota", GetFieldDados("nro_nota").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("idenota", GetFieldDados("ide_nota").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("keyeletronica", GetFieldDados("key_eletronica").ToString, False, False)
                ' An empty protocol is written back. That clears the "already delivered" state
                ' that F12Button_Click checks.
                oComando.CommandText = oComando.CommandText.Parametro("nroprotocolocomprovante", "", False, False)

                ' The update runs on the connection just opened into oComando, and
                ' F12Button_Click's Finally closes it.
                If Not oAdo.THGenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    Throw New Exception("Erro ao Atualizar Dados da NFe !")
                End If
                Auxiliar.FechaShowAndNull(oMSG)


                MessageBox.Show(Me, "Cancelamento do Comprovante de Entrega Enviado com Sucesso", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                bRetorno = True
            End If

            Return bRetorno

        Catch ex As Exception
            bRetorno = False
            Throw New Exception("CancelarComprovante: " & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Function

    ''' <summary>
    ''' Builds and sends the delivery-proof event from the entry fields and the loaded note. On
    ''' success it saves the new sequence number, reconnects and stores the returned protocol on the
    ''' note. It returns False without a message when EnviarEvento returns False. Errors are
    ''' re-thrown with the function name.
    ''' </summary>
    Private Function EnviarComprovante() As Boolean
        Dim objEvento As Invoicy.EnvioEvento

        Dim oServer As Conexao.Util.Server = Nothing
        Dim strParam As ClassPublicas.strResposta
        Dim eTipoConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL

        Dim bRetorno As Boolean = False

        Try
            Auxiliares.Auxiliar.IniciaShow(oMSG, "Enviando Evento de Comprovante Entregue !", Me, 0, True)

            objEvento = New Invoicy.EnvioEvento()
            objEvento.Evento = New Invoicy.EnvioEventoEvento()
            objEvento.Evento.EveInf = New Invoicy.EnvioEventoEventoEveInf()
            objEvento.Evento.EveInf.Evedet = New Invoicy.EnvioEventoEventoEveInfEvedet()
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega = New Invoicy.EnvioEventoEventoEveInfEvedetComprovanteEntrega()

            Dim sSql As String
            Dim sSerie As String
            Dim sEvenSeq As String

            sSql = "" : sSerie = ""

            If objSTR.RetString(Me.ComboBoxNroSerie.Text, vbTab, 2).Trim = "(O)" Then
                eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_ONLINE
            End If
            sSerie = objSTR.RetString(Me.ComboBoxNroSerie.Text, "-", 1).Trim
            sSerie = Integer.Parse(sSerie).ToString
            objEvento.Evento.NtfCnpjEmissor = drEmpresa("nro_cnpj").ToString.Trim
            objEvento.Evento.ChaAcesso = GetFieldDados("key_eletronica").ToString
            ' The note number is taken as typed, without Trim, while the series is parsed. So the
            ' INI key here matches the one read by CancelarComprovante only when the same text is
            ' entered.
            objEvento.Evento.NtfNumero = TEditNroNota.Text
            objEvento.Evento.NtfSerie = sSerie

            sEvenSeq = ""
            objINI.VarIni("NFE Eventos Comprovantes", objEvento.Evento.NtfNumero & "_" & objEvento.Evento.NtfSerie, sEvenSeq, Path.Combine(CurDir, "NOTAS.INI"), "R")
            sEvenSeq = sEvenSeq & ""
            sEvenSeq = sEvenSeq.Trim
            ' The next sequence is one more than the stored value, with 0 when missing. For
            ' example, a stored "2" sends "3". The new value is written back only after a
            ' successful send, so a failed send reuses the same number.
            If sEvenSeq = "" Then sEvenSeq = "0"
            sEvenSeq = (Convert.ToInt32(sEvenSeq) + 1).ToString

            objEvento.Evento.EveInf.EveTp = "110130"
            objEvento.Evento.EveInf.EvenSeq = sEvenSeq
            objEvento.Evento.EveInf.Evedet.EveDesc = "Comprovante de Entrega da NF-e"

            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.tpAutor = CByte("1")
            ' These conversions follow the current culture for the decimal mark. TEditDocumento
            ' already passed the Long check, and the coordinates passed Double.Parse in
            ' F12Button_Click.
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.nDoc = CULng(Me.TEditDocumento.Text)
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.xNome = Me.TextBoxNome.Text

            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.latitude = CDec(Me.TEditLatitude.Text)
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.longitude = CDec(Me.TEditLongitude.Text)

            ' The date/time string already passed the objDATA.CToST check in F12Button_Click
            ' before it is converted here.
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.dhEntrega = objDATA.CToDT(Me.MaskedTextBoxdhEntrega.Text)

            ' The field already holds the AjustarFuso form by now, because F12Button_Click rewrote
            ' it before calling this function.
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.fusoEntrega = Me.MaskedTextBoxFusoEntrega.Text

            ' The Base64 of the whole attached file is sent, as read by ButtonAnexar_Click.
            objEvento.Evento.EveInf.Evedet.ComprovanteEntrega.hashEntrega = sFileAnexo64

            strParam = New ClassPublicas.strResposta
            strParam.sCodTerminal = Me.sTerminal

            If clsInvoicy.EnviarEvento(Me.oMSG, objEvento, strParam, "") Then

                ' The sequence is saved right after the send and before the database update. If
                ' the update then fails, the next send still moves on to a new number.
                objINI.VarIni("NFE Eventos Comprovantes", objEvento.Evento.NtfNumero & "_" & objEvento.Evento.NtfSerie, objEvento.Evento.EveInf.EvenSeq, Path.Combine(CurDir, "NOTAS.INI"), "W")

                sSql = ClassComando.UpdateNotaComprovante()

                Auxiliar.IniciaShow(oMSG, "Conectando a Base de Dados" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")",
                               Me, 0, True)
                With oComando
                    If Not ProPublicas.VerDadosInicial(Nothing, oServer, .Connection, False, False, ProPublicas.sCodLoja, False, False, False, eTipoConexao, False) Then
                        Throw New Exception("Erro ao Conectar na Base de Dados !" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")")
                    End If
                End With


                Auxiliar.IniciaShow(oMSG, "Atualizando Informações da NFe !" & vbNewLine & "(" & If(eTipoConexao = Auxiliares.Auxiliar.TipoConexao.CONEXAO_LOCAL, "Local", "OnLine") & ")", Me, 0, True)
                oComando.Parameters.Clear()
                oComando.CommandText = sSql

                oComando.CommandText = oComando.CommandText.Parametro("codloja", Almevik.ProPublicas.sCodLoja, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("nroserie", GetFieldDados("nro_serie").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("nronota", GetFieldDados("nro_nota").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("idenota", GetFieldDados("ide_nota").ToString, False, False)
                oComando.CommandText = oComando.CommandText.Parametro("keyeletronica", GetFieldDados("key_eletronica").ToString, False, False)
                ' Stores the protocol left in strParam by EnviarEvento. A non-empty value makes a
                ' later lookup of this note offer cancellation instead of entry.
                oComando.CommandText = oComando.CommandText.Parametro("nroprotocolocomprovante", strParam.sProtocolo, False, False)

                If Not oAdo.THGenericExecSqlNonQuery(oComando, True, False, True, True) Then
                    Throw New Exception("Erro ao Atualizar Dados da NFe !")
                End If
                bRetorno = True

                Auxiliar.FechaShowAndNull(oMSG)

                MessageBox.Show(Me, "Comprovante de Entrega Enviado com Sucesso", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return bRetorno

        Catch ex As Exception
            bRetorno = False
            Throw New Exception("EnviarComprovante: " & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Function

    ''' <summary>
    ''' Finds the note for the chosen series and number and stores it in odrNFe. When several rows
    ''' match, a selection dialog lets the user pick one, and closing it without a choice returns
    ''' False. Errors are shown here and return False, so F12Button_Click only continues on True.
    ''' </summary>
    Private Function DesenharTela() As Boolean
        Dim bReturno As Boolean
        Dim objSelect As Almevik.Formbrowser
        Dim dt As DataTable = New DataTable
        bReturno = False
        ' Clearing the row first means a failed lookup can never leave an older note to be sent or
        ' cancelled.
        Me.odrNFe = Nothing
        Try
            Dim sSerie As String = ""

            Auxiliar.IniciaShow(oMSG, "Aguarde, Verificando Notas !", Me, 0, True)

            sSerie = objSTR.RetString(Me.ComboBoxNroSerie.Text, "-", 1).Trim
            sSerie = Integer.Parse(sSerie).ToString

            oComando.CommandText = CStr(ClassNota.ClassComando.SelectNotaParaComprovante())
            oComando.CommandText = oComando.CommandText.Parametro("codloja", Almevik.ProPublicas.sCodLoja, False, False)
            oComando.CommandText = oComando.CommandText.Parametro("nroserie", sSerie, False, False)
            oComando.CommandText = oComando.CommandText.Parametro("nronota", TEditNroNota.Text.Trim, False, False)
            oComando.CommandText = oComando.CommandText.Parametro("nrocnpj", drEmpresa("nro_cnpj").ToString, True, False)

            Dim oErro As Exception = Nothing
            With Me.oAdo
                If .THGenericReadSql(dt, Me.oComando, "TB_NOTAS", oErro, True) AndAlso dt.Rows.Count > 0 Then
                    Auxiliar.FechaShowAndNull(oMSG)

                    If dt.Rows.Count > 1 Then

                        objSelect = New Formbrowser()
                        objSelect._sTipo = "NCE"
                        objSelect._sTitulo = "Selecione a NFe"
                        objSelect._objData = dt
                        objSelect.ShowDialog(Me)

                        ' Only the first row of the selection is used, even if more come back.
                        bReturno = If(objSelect._dtSel IsNot Nothing AndAlso objSelect._dtSel.Rows.Count > 0, True, False)

                        If bReturno Then
                            odrNFe = objSelect._dtSel.Rows(0)
                        End If
                        objSelect.Dispose()

                    Else
                        bReturno = True
                        odrNFe = dt.Rows(0)
                    End If

                Else
                    bReturno = False
                    MessageBox.Show(Me, "Nota não Localizada, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TEditNroNota.Focus() : TEditNroNota.Select()
                End If
            End With
        Catch ex As Exception
            bReturno = False
            MessageBox.Show(Me, "DesenharTela: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
        Return bReturno
    End Function

    ''' <summary>
    ''' Reads one column of the loaded note. odrNFe must be set, so this is only valid after
    ''' DesenharTela returned True. A missing column throws.
    ''' </summary>
    Private Function GetFieldDados(sField As String) As Object
        Return Me.odrNFe.Item(sField)
    End Function

    ''' <summary>
    ''' One flag switches between the two steps. True opens the series and note inputs and locks
    ''' every delivery input, and False does the reverse. Other code reads ComboBoxNroSerie.Enabled
    ''' to know the current step.
    ''' </summary>
    Private Sub Habilitar(bHabilitar As Boolean)

        Me.ComboBoxNroSerie.Enabled = bHabilitar
        Me.TEditNroNota.Enabled = Me.ComboBoxNroSerie.Enabled

        Me.TEditDocumento.Enabled = Not Me.ComboBoxNroSerie.Enabled

        Me.TextBoxNome.Enabled = Me.TEditDocumento.Enabled

        Me.TEditLatitude.Enabled = Me.TEditDocumento.Enabled
        Me.TEditLongitude.Enabled = Me.TEditDocumento.Enabled

        Me.MaskedTextBoxdhEntrega.Enabled = Me.TEditDocumento.Enabled
        Me.MaskedTextBoxFusoEntrega.Enabled = Me.TEditDocumento.Enabled

        Me.ButtonAnexar.Enabled = Me.TEditDocumento.Enabled

    End Sub

    ''' <summary>
    ''' Returns the form to the lookup step with empty delivery fields and no attachment. odrNFe is
    ''' kept until the next lookup clears it. Any exception here is ignored, so a reset never stops
    ''' the caller.
    ''' </summary>
    Private Sub IniciarTela()
        Try
            Me.TEditNroNota.Text = "0"

            Me.TEditDocumento.Text = ""
            Me.TextBoxNome.Text = ""
            ' Coordinates reset to a zero value. F12Button_Click rejects zero, so the user must
            ' enter real ones.
            Me.TEditLatitude.Text = "0,0000"
            Me.TEditLongitude.Text = "0,0000"

            Me.MaskedTextBoxdhEntrega.Text = ""
            Me.MaskedTextBoxFusoEntrega.Text = ""
            Me.TextBoxAnexo.Text = ""

            Me.sFileAnexo64 = ""
            Me.Habilitar(True)
            Me.ComboBoxNroSerie.Focus() : Me.ComboBoxNroSerie.Select()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lets only a letter C, Q or X (either case) through, plus Enter, Backspace and the character
    ''' whose code equals Keys.Delete (46). Every other key is marked handled and dropped. It has no
    ''' Handles clause, so it runs only where code attaches it.
    ''' </summary>
    Private Sub oColumnTextBoxStsNFe_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar <> Chr(Keys.Enter) _
            AndAlso (Not e.KeyChar = Chr(Keys.Delete) _
            And Not e.KeyChar = Chr(Keys.Back)) Then

            If Not Char.IsLetter(e.KeyChar) Then
                e.Handled = True
            ElseIf Not e.KeyChar = Chr(Keys.Delete) _
                And Not e.KeyChar = Chr(Keys.Back) Then
                If Not Auxiliares.Publicas.objSTR.InList(CStr(e.KeyChar), "C;Q;X;c;q;x;", ";") Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

#End Region

End Class
