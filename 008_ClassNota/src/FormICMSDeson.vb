' Dialog that lets the user choose an ICMS desoneration motive, a percentage and a fiscal message
' for the products in strProdutos, which the caller sets before showing it. On load, CarregaCombo
' fills both combos and restores the last motive and the stored messages from notas.ini in the
' working directory. For each product with a positive dpICMSDeson it also copies the percentage
' into the edit box and preselects the message tied to that product's NCM through MensagensDeson.
' F12 (key or button) runs GravarDados, which writes the chosen values back into those products
' and into the INI file, then ends with OK; F9 ends with No. WndProc and the Activated handler
' keep focus on this form while it is the newest open one.
Imports Nota
Imports Auxiliares
Imports Auxiliares.clsWin32

Public Class FormICMSDeson
    ''' <summary>
    ''' Must be assigned before the form loads, because CarregaCombo and GravarDados both iterate
    ''' it; only items with dpICMSDeson greater than 0 are read or changed.
    ''' </summary>
    Public strProdutos As List(Of Nota.NotaProduto) = Nothing
    Public _dtPromocoes As DataTable = Nothing
    ''' <summary>
    ''' Progress alert shared by GetConfiguracao and GravarDados; each opens it with
    ''' Auxiliar.IniciaShow and releases it in Finally with FechaShowAndNull.
    ''' </summary>
    Dim oMSG As Auxiliares.FrmShowAlert = Nothing
    ''' <summary>
    ''' False until the first Activated event, which uses it to run the one-time focus setup.
    ''' </summary>
    Dim bShow As Boolean

    Private Const WM_CHANGEUISTATE As Integer = &H127
    Private Const UIS_CLEAR As Integer = 2
    Private Const UISF_HIDEACCEL As Integer = 2
    Public Const UISF_ACTIVE As Integer = &H4

    ''' <summary>
    ''' Resolved from the working directory when the form is constructed, so a later directory
    ''' change does not move the INI file used by this instance.
    ''' </summary>
    Dim sININTFG As String = IO.Path.Combine(CurDir(), "notas.ini")
    ''' <summary>
    ''' Holds the NCM of the last product with a positive percentage seen by CarregaCombo.
    ''' </summary>
    Dim sNCM As String = ""


    Public Sub New()
        InitializeComponent()

        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen

        Me.Text = "ICMS Deson"
        Me.MinimumSize = New Size(Me.Width, Me.Height) 'Coloca tamanho mínimo para não bagunçar o formulário

        Me.ShowInTaskbar = False
        Me.ControlBox = True

        ' These anchors let the combos stretch horizontally, keep the percentage field on the
        ' right, and make the frame labels and F9/F12 buttons follow resizing above the minimum
        ' size.
        Me.LabelmotDeson.Anchor = AnchorStyles.Left
        Me.ComboBoxmotDeson.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        Me.LabelpICMSDeson.Anchor = AnchorStyles.Right
        Me.EditpICMSDeson.Anchor = AnchorStyles.Right
        Me.LabelMensagemFiscal.Anchor = AnchorStyles.Left
        Me.ComboBoxMensagemFiscal.Anchor = AnchorStyles.Left Or AnchorStyles.Right

        Me.lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' forca o focus
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SYSCOMMAND = 274 ' 0x112
        Const WM_WINDOWPOSCHANGED = &H47
        Const SC_MINIMIZE = &HF020
        Select Case m.Msg
            Case WM_WINDOWPOSCHANGED
                ' Only when this form is the last entry in Application.OpenForms is it
                ' re-activated after a position change, so focus returns to the newest dialog.
                If (Application.OpenForms.Item(Application.OpenForms.Count - 1).Name = Me.Name) AndAlso Not Me.Focused Then
                    Me.Activate()
                    Me.Focus()
                End If
            Case WM_SYSCOMMAND
                If m.WParam.ToInt32 = SC_MINIMIZE Then
                    ' Minimize is handed to objAUX.MostrarDesktop and the message is not passed to
                    ' the base class, so the default minimize never runs for this window.
                    objAUX.MostrarDesktop()
                    Exit Sub
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' ORs bit &H200 into the window class style, keeping the styles the base class already
            ' set.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    Private Sub CarregaCombo()
        Try
            ComboBoxmotDeson.Items.Clear()
            ComboBoxMensagemFiscal.Items.Clear()

            ComboBoxmotDeson.Items.Add(" 1 – Taxi")
            ComboBoxmotDeson.Items.Add(" 3 – Produtor Agropecuario")
            ComboBoxmotDeson.Items.Add(" 4 – Frotista/Locadora")
            ComboBoxmotDeson.Items.Add(" 5 – Diplomatico/Consular")
            ComboBoxmotDeson.Items.Add(" 6 – Utilitarios e Motocicletas da Amazonia Ocidental e Areas de Livre Comercio (Resolucao 714/88 e 790/94 – CONTRAN e suas alteracoes)")
            ComboBoxmotDeson.Items.Add(" 7 – SUFRAMA")
            ComboBoxmotDeson.Items.Add(" 8 – Venda a Orgaos publicos")
            ComboBoxmotDeson.Items.Add(" 9 – Outros")
            ComboBoxmotDeson.Items.Add("10 – Deficiente Condutor (Convenio ICMS 38/12)")
            ComboBoxmotDeson.Items.Add("11 – Deficiente Nao Condutor (Convenio ICMS 38/12)")
            ComboBoxmotDeson.Items.Add("12 – Orgao de fomento e desenvolvimento agropecuario")
            ComboBoxmotDeson.Items.Add("90 - Solicitado pelo Fisco")

            ' The code reads the result back from sMotDeson, with "9" passed in as its starting
            ' value.
            Dim sMotDeson As String = "9"
            objINI.VarInis("Gerais", "Ult motDeson Utilizado", sMotDeson, sININTFG, "RW")
            sMotDeson = (sMotDeson & "").Trim()

            If sMotDeson <> "" Then
                For i As Integer = 0 To ComboBoxmotDeson.Items.Count - 1
                    ' Items start with the code right-aligned in two characters, so the saved code
                    ' is padded the same way: "9" becomes " 9 " and matches " 9 – Outros", while
                    ' "10" becomes "10 " and matches the item for 10.
                    If ComboBoxmotDeson.Items(i).ToString.Substring(0, 3) = sMotDeson.PadLeft(2) & " " Then
                        ComboBoxmotDeson.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

            ' Each message is added in the "code - text" form that MensagensDeson searches for and
            ' GravarDados splits on " - "; an empty stored text leaves that entry out.
            Dim sMensagemFiscal As String = "Desoneracao ICMS conforme disposto no art. 154 do anexo I do RICMS/SP"
            objINI.VarInis("NCM MSG DESON FISCO 01", "Mensagem", sMensagemFiscal, sININTFG, "RW")
            sMensagemFiscal = (sMensagemFiscal & "").Trim()
            If sMensagemFiscal <> "" Then
                ComboBoxMensagemFiscal.Items.Add("01 - " & sMensagemFiscal)
            End If

            sMensagemFiscal = "Isento Conforme RICMS-SP/2000, Livro VI, Anexo I, Artigo 66"
            objINI.VarInis("NCM MSG DESON FISCO 02", "Mensagem", sMensagemFiscal, sININTFG, "RW")
            sMensagemFiscal = (sMensagemFiscal & "").Trim()
            If sMensagemFiscal <> "" Then
                ComboBoxMensagemFiscal.Items.Add("02 - " & sMensagemFiscal)
            End If

            ' Each product with a positive percentage overwrites the edit box and sNCM, so the
            ' last such product decides the percentage and the preselected message.
            For i As Integer = 0 To strProdutos.Count - 1
                If strProdutos.Item(i).dpICMSDeson > 0 Then
                    EditpICMSDeson.Text = objAUX.FormatDec(CStr(strProdutos.Item(i).dpICMSDeson), 2, True)
                    sNCM = strProdutos.Item(i).sDscClassificacao
                    MensagensDeson(sNCM)
                End If
            Next

            ' Only shows and closes the progress alert; its result is not used here.
            Me.GetConfiguracao()
        Catch ex As Exception
            ' The wrapped error reaches the Load handler, which shows it and sets DialogResult to
            ' Cancel.
            Throw New Exception("CarregaCombo: " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Paints each item with the combo's fore colour, or with the system highlight-text brush when
    ''' selected, over the background that DrawBackground drew for that state.
    ''' </summary>
    Private Sub ComboBox_DrawItem(sender As Object, e As DrawItemEventArgs) Handles ComboBoxmotDeson.DrawItem, ComboBoxMensagemFiscal.DrawItem
        If e.Index < 0 Then Exit Sub
        Dim cbx As ComboBox = DirectCast(sender, ComboBox)
        e.DrawBackground()
        Using foreBrush As New SolidBrush(cbx.ForeColor)
            Dim bckBrush As Brush = foreBrush
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                bckBrush = System.Drawing.SystemBrushes.HighlightText
            End If
            e.Graphics.DrawString(cbx.Items(e.Index).ToString, cbx.Font, bckBrush, e.Bounds)
        End Using
        e.DrawFocusRectangle()
    End Sub

    Private Sub ComboBox_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles ComboBoxmotDeson.MeasureItem, ComboBoxMensagemFiscal.MeasureItem
        If e.Index < 0 Then Exit Sub
        If sender Is ComboBoxMensagemFiscal Then
            ' Height is measured with the text wrapped to DropDownWidth, so long entries such as
            ' motive 6 take several lines in the variable-height list.
            e.ItemHeight = e.Graphics.MeasureString(DirectCast(sender, ComboBox).Items(e.Index).ToString(), DirectCast(sender, ComboBox).Font, DirectCast(sender, ComboBox).DropDownWidth).Height
        Else
            e.ItemHeight = e.Graphics.MeasureString(DirectCast(sender, ComboBox).Items(e.Index).ToString(), DirectCast(sender, ComboBox).Font, DirectCast(sender, ComboBox).DropDownWidth).Height
        End If
    End Sub

    Private Sub DesenharTela(bExibir As Boolean)

    End Sub
    Private Sub FormICMSDeson_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.bShow = False
        Try
            ' Owner drawing with variable heights is what makes the DrawItem and MeasureItem
            ' handlers take effect.
            Me.ComboBoxmotDeson.DrawMode = DrawMode.OwnerDrawVariable
            Me.ComboBoxMensagemFiscal.DrawMode = DrawMode.OwnerDrawVariable

            Me.ComboBoxmotDeson.DropDownStyle = ComboBoxStyle.DropDownList
            Me.ComboBoxMensagemFiscal.DropDownStyle = ComboBoxStyle.DropDownList

            ' The motive width is taken before the message width is raised, so both end at the
            ' message combo's original width plus 100: 300 becomes 400 for each.
            Me.ComboBoxmotDeson.DropDownWidth = Me.ComboBoxMensagemFiscal.DropDownWidth + 100
            Me.ComboBoxMensagemFiscal.DropDownWidth = Me.ComboBoxMensagemFiscal.DropDownWidth + 100

            Me.ComboBoxMensagemFiscal.DropDownHeight = Me.ComboBoxMensagemFiscal.DropDownHeight + 20

            CarregaCombo()
            Application.DoEvents()

        Catch ex As Exception
            MessageBox.Show(Me, "Load: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = DialogResult.Cancel
        End Try
    End Sub

    Private Function GetConfiguracao() As Boolean
        Dim bRetorno As Boolean = False
        ' Returns True unless the Try body throws; the alert is closed in Finally either way.
        Auxiliar.IniciaShow(Me.oMSG, "Verificando Informações das Integrações !", Me, 0, True)
        Try
            bRetorno = True

        Catch ex As Exception
            bRetorno = False
            MessageBox.Show(Me, "GetConfiguracao: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(Me.oMSG)
        End Try
        Return bRetorno
    End Function

    Private Sub GravarDados()
        Auxiliar.IniciaShow(Me.oMSG, "Gravando Informações da Integração !", Me, 0, True)
        Dim oProduto As Nota.NotaProduto
        Dim sMotDeson As String = Nothing
        Try
            Dim sMensagemFiscal As String = ""
            Dim sCodMenFiscal As String = ""

            ' The code is the first two characters of the item, trimmed: " 9 – Outros" gives "9",
            ' which CarregaCombo pads back when it restores it. With no selection sMotDeson stays
            ' Nothing.
            If ComboBoxmotDeson.SelectedIndex > -1 Then
                sMotDeson = ComboBoxmotDeson.Items(ComboBoxmotDeson.SelectedIndex).ToString
                sMotDeson = sMotDeson.Substring(0, 2).Trim
                objINI.VarInis("Gerais", "Ult motDeson Utilizado", sMotDeson, sININTFG, "W")
            End If

            If ComboBoxMensagemFiscal.SelectedIndex > -1 Then
                ' Field 1 before " - " is the message code and field 2 its text; field 1 is stored
                ' per NCM below. With no selection both stay empty, and since any string contains
                ' the empty string, nothing is then appended to sinfAdProd.
                sMensagemFiscal = objSTR.RetString(ComboBoxMensagemFiscal.Items(ComboBoxMensagemFiscal.SelectedIndex), " - ", 1).Trim()
                sCodMenFiscal = objSTR.RetString(ComboBoxMensagemFiscal.Items(ComboBoxMensagemFiscal.SelectedIndex), " - ", 2).Trim()
            End If

            For i As Integer = 0 To strProdutos.Count - 1
                oProduto = strProdutos.Item(i)
                With oProduto
                    ' Products with zero percentage are skipped. For the rest, the edit box value
                    ' replaces the percentage, dvICMSDeson is reset to 0 and the motive is
                    ' cleared, so a 0 in the edit box removes the desoneration. Text that
                    ' Decimal.Parse cannot read ends in the Catch block.
                    If .dpICMSDeson > 0 Then
                        .dpICMSDeson = Decimal.Parse(EditpICMSDeson.Text)
                        .dvICMSDeson = 0
                        .smotDesICMS = ""
                        .sinfAdProd = If(.sinfAdProd, "")

                        If Decimal.Parse(EditpICMSDeson.Text) > 0 Then
                            .smotDesICMS = sMotDeson
                            ' The message text is appended to any text already there, with no
                            ' separator, unless that text already contains it.
                            If Not .sinfAdProd.Contains(sCodMenFiscal) Then
                                .sinfAdProd &= sCodMenFiscal
                            End If
                            ' Remembers the chosen message code for this product's NCM, the key
                            ' that MensagensDeson looks up next time.
                            objINI.VarInis("NCM COD MSG DESON FISCO", .sDscClassificacao, sMensagemFiscal, sININTFG, "W")
                        End If
                        ' Writing the item back keeps the list current even if NotaProduto is a
                        ' structure, where oProduto would be a copy.
                        strProdutos.Item(i) = oProduto
                    End If
                End With
            Next


        Catch ex As Exception
            ' Errors are passed on to F12Button_Click, which shows them and does not set
            ' DialogResult to OK.
            Throw New Exception("GravarDados: " & vbCrLf & ex.Message)
        Finally
            Auxiliar.FechaShowAndNull(Me.oMSG)
        End Try
    End Sub
    Private Sub MensagensDeson(sNCM As String)
        Dim sCodMenDesonFisco As String = "01"
        ' Two NCMs are first given the codes 01 and 02 as defaults in the section that maps an NCM
        ' to a message code.
        objINI.VarInis("NCM COD MSG DESON FISCO", "30044910", sCodMenDesonFisco, sININTFG, "RW")
        sCodMenDesonFisco = "02"
        objINI.VarInis("NCM COD MSG DESON FISCO", "40141000", sCodMenDesonFisco, sININTFG, "RW")
        sCodMenDesonFisco = ""
        ' Looks up the code for this NCM, starting empty, then reads the text under "NCM MSG DESON
        ' FISCO <code>" and selects the item built as in CarregaCombo, e.g. "01 - " plus that
        ' text. If the code, the text or the item is missing, the selection is left as it was.
        objINI.VarInis("NCM COD MSG DESON FISCO", sNCM, sCodMenDesonFisco, sININTFG, "RW")
        sCodMenDesonFisco = (sCodMenDesonFisco & "").Trim()
        If sCodMenDesonFisco <> "" Then
            sNCM = sCodMenDesonFisco
            sCodMenDesonFisco = ""
            objINI.VarInis("NCM MSG DESON FISCO " & sNCM, "Mensagem", sCodMenDesonFisco, sININTFG, "RW")
            sCodMenDesonFisco = (sCodMenDesonFisco & "").Trim()
            If sCodMenDesonFisco <> "" Then
                Dim i = ComboBoxMensagemFiscal.Items.IndexOf(sNCM & " - " & sCodMenDesonFisco)
                If i > -1 Then
                    ComboBoxMensagemFiscal.SelectedIndex = i
                End If
            End If
        End If
    End Sub

    Private Sub FormICMSDeson_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview routes keys here first. Enter is left alone on a button or an open drop-down
        ' so they keep their own handling; otherwise it is swallowed and moves focus on, or to F12
        ' from the message combo, the last field.
        Select Case e.KeyValue
            Case Keys.Enter
                If DirectCast(sender, Form).ActiveControl.GetType Is GetType(Button) OrElse (DirectCast(sender, Form).ActiveControl.GetType Is GetType(ComboBox) AndAlso DirectCast(DirectCast(sender, Form).ActiveControl, ComboBox).DroppedDown) Then
                    Exit Sub
                End If
                e.Handled = True
                e.SuppressKeyPress = True
                If DirectCast(sender, Form).ActiveControl Is ComboBoxMensagemFiscal Then
                    F12Button.Select()
                    F12Button.Focus()
                Else
                    SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
            Case Keys.F9
                ' F9 and F12 call the click handlers directly, and the handlers check the button's
                ' Enabled state themselves.
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' Setting DialogResult ends a ShowDialog call with No, without saving.
                Me.DialogResult = DialogResult.No
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ' DialogResult is set only after GravarDados returns, so a save error leaves the
                ' dialog open; the Finally block re-enables both buttons in every case.
                GravarDados()
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub
    Private Sub FormICMSDeson_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        Const WM_UPDATEUISTATE As Integer = &H128
        Const UISF_HIDEFOCUS As Integer = 1
        ' On the first activation only, the hidden-focus state is cleared on each direct child
        ' combo and button so focus cues show from the start, and the motive combo gets focus.
        ' Later activations re-activate the form only when it is visible and not focused.
        If Not bShow Then
            bShow = True
            For Each c As Control In Me.Controls
                If TypeOf c Is ComboBox OrElse TypeOf c Is Button Then
                    SendMessage(c.Handle, WM_UPDATEUISTATE, MakeParam(UIS_CLEAR, UISF_HIDEFOCUS), 0)
                End If
            Next
            ComboBoxmotDeson.Focus()
            Me.ComboBoxmotDeson.Select()
        Else
            If Not Me.Focused AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub

End Class
