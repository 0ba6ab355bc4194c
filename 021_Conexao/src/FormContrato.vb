' Shows a small form that captures a contract text and closes on a key. Enter or F12 closes and
' keeps the text. Escape or F9 sets bF9 and clears the text first, so a caller reading
' ContratoTextBox after closing sees an empty value. The window cannot be closed through its close
' button, and a minimize request is redirected to objAUX.MostrarDesktop.
Imports Auxiliares.Publicas

Public Class FormContrato
#Region "Propriedades"
    ''' <summary>
    ''' This is True after Escape or F9 and False after Enter or F12, so callers can tell a cancel
    ''' from a confirm.
    ''' </summary>
    Public bF9 As Boolean = False
#End Region
#Region "Construtor"
    Public Sub New()

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Loja"
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Select Case m.Msg

            '//Intercepta o comando de Minimizar da Taskbar
            '//=============================================
            Case WM_SYSCOMMAND
                ' Exit Sub skips MyBase.WndProc, so the form itself is never minimized.
                If m.WParam.ToInt32 = SC_MINIMIZE Then
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If

        End Select

        MyBase.WndProc(m)

    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim vParams As CreateParams = MyBase.CreateParams

            ' CS_NOCLOSE disables the close button, which leaves the key handlers as the way out.
            vParams.ClassStyle = vParams.ClassStyle Or CS_NOCLOSE

            Return vParams
        End Get
    End Property
#End Region
    Private Sub FormContrato_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ContratoTextBox.Select()
        ContratoTextBox.Focus()
    End Sub
    Private Sub sair()
        Try
            ' The text is cleared before Close so that a cancelled entry leaves nothing behind to
            ' be read.
            If bF9 Then
                ContratoTextBox.Text = String.Empty
            End If
            Me.Close()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub ContratoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ContratoTextBox.KeyDown
        Try
            ' Enter is handled here rather than in the form handler, and bF9 is reset so the typed
            ' text is kept.
            If e.KeyValue = Keys.Enter Then
                bF9 = False
                sair()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Erro ContratoTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormContrato_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape
                    bF9 = True
                    sair()
                Case Keys.F9
                    bF9 = True
                    sair()
                Case Keys.F12
                    bF9 = False
                    sair()
            End Select
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Erro FormContrato_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
