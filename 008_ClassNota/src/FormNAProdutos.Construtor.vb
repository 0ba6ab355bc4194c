' Sets up the product entry form. The constructor sets window behaviour, tab and combo box
' appearance, text box length limits and anchoring, calls Desenhar(True), and finally maximizes
' the window. CreateParams adds a window class style to the form. WndProc catches the minimize
' system command and calls Publicas.objAUX.MostrarDesktop instead of letting the window minimize.
' The public fields carry a product position, a forced-change flag, and note purpose, type and
' state defaults, which start at the values set here.
Imports System.Windows.Forms
Imports System.ComponentModel

Imports ClassNota.NFeSefaz
Imports Conexao
Imports Auxiliares
Imports System.Data.DataTableExtensions
Imports System.Xml.Serialization
Imports ZenreRa
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Imports System.ServiceModel

Partial Public Class FormNAProdutos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at -1, which can never be a zero-based list index.
    ''' </summary>
    Public _iPosProduto As Integer = -1
    Public _bForcaQAlterou As Boolean = False
    Public _finNFe As ClassNota.Nota.enumfinNFe = ClassNota.Nota.enumfinNFe.NFeNormal
    Public _tpNf As ClassNota.Nota.enumtpNf = ClassNota.Nota.enumtpNf.NFeSaida
    Public _TUf As TUf = TUf.SP
#Region "Auto Generated"

#End Region

    Private ilastCol As Integer = -1

    Public WithEvents MaskedTextBoxLoteDtVal As MaskedTextBox
    Public WithEvents MaskedTextBoxLoteDtFab As MaskedTextBox


    ''' <summary>
    ''' The F9 button leaves the form through Sair, passing "N".
    ''' </summary>
    Private Sub ButtonF9_Click(sender As Object, e As EventArgs) Handles ButtonF9.Click
        Sair("N")
    End Sub

    Private bClose As Boolean = False

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get

            Dim cp As CreateParams = MyBase.CreateParams
            ' &H200 is the Win32 CS_NOCLOSE class style, which disables Close on the window menu;
            ' it is ORed in so the base class styles are kept.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp

        End Get

    End Property

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        'Esse tá forçado
        Me.KeyPreview = True
        Me.ControlBox = True
        Me.ShowIcon = False
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Produtos"
        ' Captures the designer size before the form is maximized at the end of the constructor,
        ' so the user cannot shrink the form below its original layout.
        Me.MinimumSize = New Size(Me.Width, Me.Height)

        For Each tpProduto As TabPage In TabControlProduto.TabPages
            tpProduto.BackColor = System.Drawing.SystemColors.Control
        Next
        ' With OwnerDrawFixed, the tab headers are painted by a DrawItem handler rather than by
        ' the system.
        TabControlProduto.DrawMode = TabDrawMode.OwnerDrawFixed

        ''Problema 2
        'Col largura do modBC diminui o seu Text
        ComboBoxModBCICMS.DropDownStyle = ComboBoxStyle.DropDownList
        ' DropDownList allows only listed values, and the extra 100 pixels of drop-down width keep
        ' long option text from being cut off.
        ComboBoxModBCICMS.DropDownWidth = ComboBoxModBCICMS.DropDownWidth + 100
        ComboBoxModBCICMSST.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxModBCICMSST.DropDownWidth = ComboBoxModBCICMSST.DropDownWidth + 100

        ' Suggestions come from each control's AutoCompleteCustomSource collection, not from the
        ' file system or history.
        TextBoxCFOP.AutoCompleteMode = AutoCompleteMode.Suggest
        TextBoxCFOP.AutoCompleteSource = AutoCompleteSource.CustomSource
        TextBoxSituacaoTributaria.AutoCompleteMode = AutoCompleteMode.Suggest
        TextBoxSituacaoTributaria.AutoCompleteSource = AutoCompleteSource.CustomSource

        ''Numero máximo de caracteres
        TextBoxcProd.Text = ""
        ' Each Text is cleared before its MaxLength is set; MaxLength limits only typed input, not
        ' text assigned in code.
        TextBoxcProd.MaxLength = 14
        TextBoxcProd.TextAlign = HorizontalAlignment.Left
        TextBoxNCM.Text = ""
        TextBoxNCM.MaxLength = 8
        TextBoxNCM.TextAlign = HorizontalAlignment.Left
        TextBoxCEST.Text = ""
        TextBoxCEST.MaxLength = 7
        TextBoxCEST.TextAlign = HorizontalAlignment.Left
        TextBoxUnidade.Text = ""
        TextBoxUnidade.MaxLength = 2
        TextBoxQuantidade.Text = ""
        TextBoxQuantidade.MaxLength = 10
        TextBoxValorUnitario.Text = ""
        TextBoxValorUnitario.MaxLength = 15
        TextBoxDesconto.Text = ""
        TextBoxDesconto.MaxLength = 10
        TextBoxOutrasDespesas.Text = ""
        TextBoxOutrasDespesas.MaxLength = 10
        CheckBoxIncluirBC.Checked = True
        TextBoxLoteQuantidade.Text = ""
        TextBoxLoteQuantidade.MaxLength = 10
        ' Overwrite mode makes typed digits replace the mask positions in the date fields instead
        ' of shifting them.
        MaskedTextBoxLoteDtFab.InsertKeyMode = InsertKeyMode.Overwrite
        MaskedTextBoxLoteDtVal.InsertKeyMode = InsertKeyMode.Overwrite
        TextBoxIPIPer.MaxLength = 6
        TextBoxIPIVal.MaxLength = 9
        TextBoxICMS.MaxLength = 7
        TextBoxpDif.MaxLength = 7
        TextBoxRedBCICMS.MaxLength = 7
        TextBoxpFCP.MaxLength = 7
        TextBoxICMSST.MaxLength = 7
        TextBoxRedBCICMSST.MaxLength = 7
        TextBoxMVAST.MaxLength = 7
        TextBoxBCICMSST.MaxLength = 9
        TextBoxvICMSST.MaxLength = 9
        TextBoxpFCPST.MaxLength = 7
        TextBoxOrigem.MaxLength = 1
        TextBoxPISCST.MaxLength = 2
        TextBoxPISPer.MaxLength = 7
        TextBoxCOFINSCST.MaxLength = 2
        TextBoxCOFINSPer.MaxLength = 7

        Desenhar(True)

        ' Controls that include Right in their anchor stretch with the form's width, while the
        ' code field keeps its width.
        TextBoxcProd.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        TextBoxxProd.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TextBoxCFOP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TextBoxSituacaoTributaria.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        TabControlProduto.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom


        GroupBoxLote.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ' The line labels are anchored to the edges they border, so the drawn frame follows the
        ' form as it resizes.
        lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblMiddleLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right

        ' With only Bottom set, the buttons keep their distance from the bottom edge and move
        ' proportionally sideways instead of stretching.
        ButtonF9.Anchor = AnchorStyles.Bottom
        ButtonF12.Anchor = AnchorStyles.Bottom

        Me.WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' &amp;H112 is WM_SYSCOMMAND and &amp;HF020 is SC_MINIMIZE; all other messages fall through to
    ''' the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case (m.Msg)
            Case &H112
                If (m.WParam.ToInt32() = &HF020) Then
                    Publicas.objAUX.MostrarDesktop()
                    ' Returning here skips MyBase.WndProc, so the default minimize never happens.
                    Return
                End If
        End Select

        MyBase.WndProc(m)
    End Sub

End Class
