Imports System.Threading

Partial Public Class FormSol001

    ' The delegates through which the workers' messages reach the window (Mensagem, MensagemOutros, Notificação).
    Private Delegate Sub _MSG(ByVal smsg As String, ByVal bAviso As Boolean, ByVal bTranf As Boolean)
    Private Delegate Sub _MSGOutros(ByVal smsg As String)
    Private Delegate Sub _Notification(ByVal smsg As String, ByVal bMostra As Boolean, ByVal bZera As Boolean)

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FechamentoTimer = New System.Windows.Forms.Timer(Me.components)
        Me.IxrovelProNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.AvisoTextBox = New System.Windows.Forms.TextBox()
        Me.TransfLabel = New System.Windows.Forms.Label()
        Me.DbfLabel = New System.Windows.Forms.Label()
        Me.LabelOutros = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        AddHandler Me.Timer1.Tick, AddressOf Me.Timer1_Tick
        '
        'IxrovelProNotifyIcon
        '
        Me.IxrovelProNotifyIcon.BalloonTipTitle = "ObdaLin"
        Me.IxrovelProNotifyIcon.Icon = Me.Icon
        Me.IxrovelProNotifyIcon.Text = "ObdaLin"
        Me.IxrovelProNotifyIcon.Visible = True
        AddHandler Me.IxrovelProNotifyIcon.MouseDoubleClick, AddressOf Me.NotifyIcon1_MouseDoubleClick
        '
        'DbfLabel
        '
        Me.DbfLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DbfLabel.Name = "DbfLabel"
        Me.DbfLabel.Size = New System.Drawing.Size(584, 20)
        '
        'TransfLabel
        '
        Me.TransfLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TransfLabel.Name = "TransfLabel"
        Me.TransfLabel.Size = New System.Drawing.Size(584, 20)
        '
        'LabelOutros
        '
        Me.LabelOutros.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelOutros.Name = "LabelOutros"
        Me.LabelOutros.Size = New System.Drawing.Size(584, 20)
        '
        'AvisoTextBox
        '
        Me.AvisoTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AvisoTextBox.Multiline = True
        Me.AvisoTextBox.Name = "AvisoTextBox"
        Me.AvisoTextBox.ReadOnly = True
        Me.AvisoTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        AddHandler Me.AvisoTextBox.MouseClick, AddressOf Me.AvisoTextBox_MouseClick
        '
        'FormSol001
        '
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.AvisoTextBox)
        Me.Controls.Add(Me.LabelOutros)
        Me.Controls.Add(Me.TransfLabel)
        Me.Controls.Add(Me.DbfLabel)
        Me.KeyPreview = True
        Me.Name = "FormSol001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ObdaLin"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The window's keys: F5 restarts the workers (Reinicia), F9 the data update (LimpaDados, through
    ''' FormDados) and F11 the initialisation of the store's information (Inicializar).
    ''' </summary>
    Private Sub FormSol001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F5
                    Reinicia()
                Case Keys.F9
                    LimpaDados()
                Case Keys.F11
                    Inicializar()
            End Select
        Catch ex As Exception
            Mensagem("FormSol001_KeyDown" & vbCrLf & ex.Message, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Whether OBDALIN already runs: another process of it on this machine, or another machine listed
    ''' under [Maquinas] in OBDALIN.INI (where each running copy registers itself); sMaquina then
    ''' names that machine.
    ''' </summary>
    Private Function VerOpen(ByRef sMaquina As String) As Boolean
        Dim alMaquinas As New ArrayList
        sMaquina = String.Empty
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then Return True
        Auxiliares.Publicas.objINI.oldLerSecao("Maquinas", alMaquinas, CurDir() & "\OBDALIN.INI", True)
        For Each sLinha As String In alMaquinas
            sMaquina = sLinha.Split("="c)(0).Trim
            If Not String.Equals(sMaquina, _sMaquina, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        sMaquina = String.Empty
        Return False
    End Function

End Class
