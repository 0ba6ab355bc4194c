' Windows form that edits the static PIX settings (key, account holder name and city) for one
' terminal of a store. Load cleans the caller-supplied terminal list and calls DesenharTela, which
' fills the boxes from online.ini, falls back to company data, passes them through
' ProPublicas.Configuracao and snapshots the result. F12 validates and calls GravarDados, which
' writes to the current terminal or, after two confirmations, to every listed terminal, then
' redraws to take a fresh snapshot. F9 compares the boxes with that snapshot before closing, and
' FormClosing refuses any close not flagged through bClose.
Imports System.IO
Imports System.Drawing
Imports Auxiliares
Imports Almevik
Imports System.Data.SqlClient

Public Class FormConfigPIX
    ''' <summary>
    ''' Set by the caller before the form loads; Load strips empty entries, and more than one entry
    ''' makes GravarDados offer to replicate the save.
    ''' </summary>
    Public lstTerminais As List(Of String) = Nothing
    ''' <summary>
    ''' Terminal being edited; must be set before Load, since DesenharTela calls Trim on it and
    ''' GravarDados matches list entries against it.
    ''' </summary>
    Public sTerminal As String
    ''' <summary>
    ''' Progress window shared by DesenharTela and GravarDados; each opens it and closes it again in
    ''' its Finally block.
    ''' </summary>
    Private oMSG As FrmShowAlert
    ''' <summary>
    ''' Tab-joined snapshot from MontaDadosString taken after the last load or save; F9 compares
    ''' against it to detect unsaved edits.
    ''' </summary>
    Private sGuardaDados As String
    Private sSecao As String
    ''' <summary>
    ''' FormClosing lets the form close only when this is True; F9 sets it on confirmation and Load
    ''' sets it on failure.
    ''' </summary>
    Private bClose As Boolean

    Public Sub New()
        ' Esta chamada é requerida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Dim sFolha As String = "" 'Guarda o Nome da Folha Em Execução

        '########################################################################################################################################################################################################################
        'Form Propeties
        '########################################################################################################################################################################################################################
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen

        Me.Text = "Configurar PIX"
        ' Fixes the designer size as the minimum, so the anchored controls below cannot be
        ' squeezed together.
        Me.MinimumSize = New Size(Me.Width, Me.Height)

        '########################################################################################################################################################################################################################
        'Labels
        '########################################################################################################################################################################################################################
        For Each ctrl As Control In Me.Controls

            ' Only direct children of the form are visited. Labels and link labels are matched by
            ' exact type, the other kinds by a case-insensitive search of the full type name, e.g.
            ' System.Windows.Forms.TextBox contains "textbox".
            sFolha = ctrl.GetType.ToString

            If ctrl.GetType Is GetType(System.Windows.Forms.Label) Then
                ' A label reading "tef" in any case stays pinned top-left; other labels anchor
                ' only left, so they shift vertically as the form's height changes.
                If DirectCast(ctrl, System.Windows.Forms.Label).Text.ToLower = "tef" Then
                    DirectCast(ctrl, System.Windows.Forms.Label).Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)
                Else
                    DirectCast(ctrl, System.Windows.Forms.Label).Anchor = System.Windows.Forms.AnchorStyles.Left
                End If
            ElseIf ctrl.GetType Is GetType(System.Windows.Forms.LinkLabel) Then
                DirectCast(ctrl, System.Windows.Forms.LinkLabel).Anchor = System.Windows.Forms.AnchorStyles.Right
            ElseIf sFolha.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(ctrl, System.Windows.Forms.TextBox).Anchor = (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
            ElseIf sFolha.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(ctrl, System.Windows.Forms.Button).Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)
            ElseIf sFolha.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                ' The combo box named TEFComboBox keeps its top position and stretches; other
                ' combo boxes stretch horizontally only.
                If DirectCast(ctrl, System.Windows.Forms.ComboBox).Name.ToLower <> "tefcombobox" Then
                    DirectCast(ctrl, System.Windows.Forms.ComboBox).Anchor = (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
                Else
                    DirectCast(ctrl, System.Windows.Forms.ComboBox).Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
                End If
            End If

        Next

        ' Each frame line stretches along the edge it draws.
        lblTopLine.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        lblLeftLine.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        lblRightLine.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        lblMiddleLineBottom.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        lblBottomLine.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)

        ' Bottom only: the buttons follow the bottom edge and, lacking Left or Right, shift
        ' horizontally by half of any width change.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    Private Sub DesenharTela() 'Limpa Controles
        Try
            Auxiliar.IniciaShow(oMSG, "Lendo Configurações !" & vbNewLine & "Terminal " & sTerminal, Me, 0, True)

            ' Cleared first so values from a previous load cannot survive into the empty checks
            ' below.
            TextBoxChave.Text = ""
            TextBoxNomeConta.Text = ""
            TextBoxCidadeConta.Text = ""

            ' Read ("R") from the Pix section of online.ini in the current working directory;
            ' these INI key names differ from the names used with Configuracao below.
            objINI.VarIni("Pix", "Chave", TextBoxChave.Text, Path.Combine(CurDir(), "online.ini"), "R")
            objINI.VarIni("Pix", "Titular", TextBoxNomeConta.Text, Path.Combine(CurDir(), "online.ini"), "R")
            objINI.VarIni("Pix", "Cidade", TextBoxCidadeConta.Text, Path.Combine(CurDir(), "online.ini"), "R")

            'VALORES INICIAIS
            If TextBoxChave.Text.Trim = String.Empty Then TextBoxChave.Text = drEmpresa("nro_ddd").ToString.Trim() & drEmpresa("nro_telefone").ToString.Trim()
            ' Fallbacks when the boxes are still empty: the key becomes area code plus phone, e.g.
            ' "11" and "912345678" give "11912345678", and name and city come from the company
            ' record with accents removed.
            If TextBoxNomeConta.Text.Trim = String.Empty Then TextBoxNomeConta.Text = objAUX.TiraAcento(drEmpresa("dsc_razao_social").ToString().Trim())
            If TextBoxCidadeConta.Text.Trim = String.Empty Then TextBoxCidadeConta.Text = objAUX.TiraAcento(drEmpresa("dsc_municipio").ToString().Trim())

            ' Each value then goes through Configuracao in "RW" mode for this section, terminal
            ' and store; this runs after the INI and default steps, so those values are what it
            ' receives.
            ProPublicas.Configuracao(Me, sSecao, "Chave", TextBoxChave.Text, ProPublicas.ConfiguracaoEnum.ComboBox, sTerminal.Trim(), ProPublicas.sCodLoja, , "RW")
            ProPublicas.Configuracao(Me, sSecao, "Nome Conta", TextBoxNomeConta.Text, ProPublicas.ConfiguracaoEnum.ComboBox, sTerminal.Trim(), ProPublicas.sCodLoja, , "RW")
            ProPublicas.Configuracao(Me, sSecao, "Cidade Conta", TextBoxCidadeConta.Text, ProPublicas.ConfiguracaoEnum.ComboBox, sTerminal.Trim(), ProPublicas.sCodLoja, , "RW")

            ' Snapshot taken last, after every source has filled the boxes, so an unedited form
            ' compares equal in F9.
            sGuardaDados = MontaDadosString()
        Catch ex As Exception
            ' Rethrown with the method name prefixed to the message; the calling handlers show it
            ' in a message box.
            Throw New Exception("DesenharTela: " & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Sub

    Private Sub GravarDados()
        Try
            Dim bUpDateCadastros As Boolean = False
            ' Replication is offered only for more than one terminal and needs two Yes answers;
            ' both dialogs default to No.
            If Not lstTerminais Is Nothing AndAlso lstTerminais.Count > 1 Then
                bUpDateCadastros = (MessageBox.Show(Me, "Replicar Dados para os Demais Terminais ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes)
                If bUpDateCadastros Then bUpDateCadastros = (MessageBox.Show(Me, "Todos os Terminais Terão as Mesmas Configurações" & vbNewLine & "Confirma mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes)
            End If

            Auxiliar.IniciaShow(oMSG, "Gravando Dados !", Me, 0, True)

            ' With no list the loop runs once over the current terminal. Without replication only
            ' the entry equal to sTerminal is written and the loop stops there; with it every
            ' entry is written.
            For Each Terminal As String In If(lstTerminais, New List(Of String) From {sTerminal})
                If bUpDateCadastros OrElse Terminal.Trim = sTerminal Then
                    Auxiliar.IniciaShow(oMSG, "Gravando Dados !" & vbNewLine & "Terminal " & Terminal.Trim(), Me, 0, True)
                    ' Mode "W" writes only; name and city are saved without accents, the key as
                    ' typed.
                    ProPublicas.Configuracao(Me, sSecao, "Chave", TextBoxChave.Text, , Terminal.Trim(), ProPublicas.sCodLoja, , "W")
                    ProPublicas.Configuracao(Me, sSecao, "Nome Conta", objAUX.TiraAcento(TextBoxNomeConta.Text), , Terminal.Trim(), ProPublicas.sCodLoja, , "W")
                    ProPublicas.Configuracao(Me, sSecao, "Cidade Conta", objAUX.TiraAcento(TextBoxCidadeConta.Text), , Terminal.Trim(), ProPublicas.sCodLoja, , "W")

                    If Not bUpDateCadastros Then Exit For
                End If
            Next

            ' Reloads after saving, which also refreshes sGuardaDados so F9 no longer warns about
            ' the values just saved.
            DesenharTela()
        Catch ex As Exception
            Throw New Exception("GravarDados: " & vbNewLine & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
    End Sub

    Private Function MontaDadosString() As String
        ' Values are trimmed and each followed by a tab, e.g. key, tab, LOJA, tab, SAO PAULO, tab;
        ' edits that only add surrounding spaces therefore do not count as changes.
        MontaDadosString = ""

        MontaDadosString = MontaDadosString & _
         TextBoxChave.Text.Trim & vbTab &
         TextBoxNomeConta.Text.Trim & vbTab &
         TextBoxCidadeConta.Text.Trim & vbTab
    End Function

    Private Sub FormConfigPIX_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview, set in the constructor, lets these shortcuts fire whichever control has
        ' focus; they go through the button handlers, so the same Enabled guards apply.
        Select Case e.KeyValue
            Case Keys.F9 'F9
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12 'F12
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Enter runs the same save path as F12.
    ''' </summary>
    Private Sub TEFComboBox_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyValue
            Case Keys.Enter '13 'Enter
                F12Button_Click(sender, Nothing)
        End Select
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        ' Enabled doubles as a reentry guard, since keyboard shortcuts call this handler directly.
        If F9Button.Enabled Then
            Try
                F9Button.Enabled = False
                F12Button.Enabled = False

                Dim ResultMSG As DialogResult = Windows.Forms.DialogResult.Yes
                ' Confirmation is asked only when the boxes differ from the last snapshot,
                ' defaulting to No.
                If sGuardaDados <> MontaDadosString() Then ResultMSG = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & Chr(13) & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                F9Button.Enabled = True
                F12Button.Enabled = True

                If ResultMSG = System.Windows.Forms.DialogResult.Yes Then 'Sair
                    ' Must be set before Close, or FormClosing cancels the close.
                    bClose = True
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
                F9Button.Enabled = True
                F12Button.Enabled = True
            End Try
        End If
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        If F12Button.Enabled Then
            Try
                F9Button.Enabled = False
                F12Button.Enabled = False

                Dim bContinuar As Boolean = True

                ' Name and city are required only when a key is given; with an empty key all three
                ' are saved as they are.
                If TextBoxChave.Text.Trim() <> String.Empty Then
                    If TextBoxNomeConta.Text.Trim() = String.Empty Then
                        MessageBox.Show(Me, "Nome (Conta) Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TextBoxNomeConta.Focus()
                        TextBoxNomeConta.Select()
                        bContinuar = False
                    ElseIf TextBoxCidadeConta.Text.Trim() = String.Empty Then
                        MessageBox.Show(Me, "Cidade (Conta) Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TextBoxCidadeConta.Focus()
                        TextBoxCidadeConta.Select()
                        bContinuar = False
                    End If
                End If

                ' Saving does not close the form; the buttons are re-enabled and editing
                ' continues.
                If bContinuar Then
                    GravarDados()
                End If


                F9Button.Enabled = True
                F12Button.Enabled = True
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
                F9Button.Enabled = True
                F12Button.Enabled = True
            End Try
        End If
    End Sub

    Private Sub FormConfigPIX_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks every close not flagged through bClose, including the window's own close button.
        If Not bClose Then e.Cancel = True
    End Sub

    Private Sub FormConfigPIX_Load(sender As Object, e As EventArgs) Handles Me.Load
        oMSG = Nothing
        sGuardaDados = ""
        ' Section name shared by every Configuracao read and write.
        sSecao = "PIX STATIC"
        bClose = False
        Try
            If lstTerminais IsNot Nothing AndAlso lstTerminais.Count > 0 Then
                ' Removes empty terminal names; Except also drops duplicate entries, so the
                ' replication loop writes each terminal once.
                lstTerminais = lstTerminais.Except(New List(Of String) From {""}).ToList
            End If
            DesenharTela()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormConfigPIX_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Flags the close so FormClosing lets it through when loading failed.
            bClose = True
            Me.Close()
        End Try
    End Sub

End Class
