' Shows a modal prompt for one decimal value that must lie between zero and the value it opens
' with. The constructor fills the text box with that value, and F9Button_Click and F12Button_Click
' share its buttons' enabled state to block repeated clicks. F12, the F12 button or Enter in the
' text box confirms through ValidarValor, and F9 closes the form.
Imports Auxiliares

Public Class FormValorSubsidio

    ''' <summary>
    ''' Holds the starting value, which is also the upper bound that ValidarValor enforces and the
    ''' text restored after invalid input.
    ''' </summary>
    Public _eValorInicial As Decimal


    Sub New(ByVal sTitulo As String, ByVal sDesc_Campo As String, ByVal eValorInicial As Decimal)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        KeyPreview = True

        ' Window state
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Me.Text = sTitulo
        ' The form can't shrink below its size as laid out in the designer.
        MinimumSize = New Size(Me.Width, Me.Height)
        WindowState = FormWindowState.Normal


        ' Inicializa os dados do documento com ValorInicial
        _eValorInicial = eValorInicial

        'Initialize labels names.
        LabelDesc_Campo.Text = sDesc_Campo
        TextBoxDesc_Campo.Text = _eValorInicial.ToString()

        ' Anchors are not supported on VB6
        LabelDesc_Campo.Anchor = AnchorStyles.None
        TextBoxDesc_Campo.Anchor = AnchorStyles.None

        ' Make textbox right aligned
        TextBoxDesc_Campo.TextAlign = HorizontalAlignment.Right

        ' Manually anchor
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' With only Bottom set, each button keeps its distance from the bottom edge and shifts
        ' proportionally as the width changes.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Disabling both buttons stops a second click or key press from acting while this one
            ' is handled.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' Closes without setting DialogResult to OK, so the caller can tell this apart
                ' from a confirmed value.
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                If ValidarValor(TextBoxDesc_Campo.Text, _eValorInicial) Then
                    Sair()
                    DialogResult = DialogResult.OK
                Else
                    Auxiliar.IniciaShow(Nothing, "Dados Inválidos, Verifique !", Me, 1000, True)
                    ' After rejected input, the starting value is put back and selected so the
                    ' user can type over it.
                    TextBoxDesc_Campo.Text = _eValorInicial.ToString()
                    TextBoxDesc_Campo.Focus()
                    TextBoxDesc_Campo.SelectAll()
                    TextBoxDesc_Campo.Select()

                    ' Both buttons are turned back on so the user can retry or leave.
                    F9Button.Enabled = True
                    F12Button.Enabled = True
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub FormValorSubsidio_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub


    Function ValidarValor(ByVal sValor As String, ByVal eValorMax As Decimal) As Boolean

        Dim bValido As Boolean
        Dim eValor As Decimal

        eValor = 0

        ' TryParse reads the text in the current culture and returns False for empty or
        ' non-numeric text. For example, with a maximum of 100, "150" and "-1" are rejected, while
        ' "0" and "100" are accepted.
        bValido = Decimal.TryParse(sValor, eValor)

        bValido = bValido AndAlso eValor >= 0
        bValido = bValido AndAlso eValor <= eValorMax

        Return bValido


    End Function

    Private Sub FormValorSubsidio_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyValue
            Case Keys.F9
                ' This handler sees F9 and F12 while the text box has focus only because the
                ' constructor sets KeyPreview.
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select

    End Sub

    Private Sub TextBoxDesc_Campo_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxDesc_Campo.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                ' Enter in the text box confirms the value the same way F12 does.
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub

    Private Sub TextBoxDesc_Campo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxDesc_Campo.KeyPress
        Dim Atxt = DirectCast(sender, TextBox)
        FormatVal.Valor(e, Atxt, False, 2)
        sender = Atxt
    End Sub

    Private Sub TextBoxDesc_Campo_Validated(sender As Object, e As EventArgs) Handles TextBoxDesc_Campo.Validated

    End Sub

End Class
