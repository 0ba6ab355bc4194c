' Draws a radio button entirely by hand: a white 14-pixel circle, an optional colored ring, a
' filled 7-pixel dot when checked, the text, and a dotted focus box. Each color property stores
' its value and calls Invalidate, so OnPaint runs again and reads all three. Color.Empty in a
' property selects a default look instead of a colored ring. Because the constructor turns
' AutoCheck off, clicking does not change Checked; other code must set it. The key, leave and
' create overrides only pass through to the base class.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Has no members; its type is passed to the ToolboxBitmap attribute below to locate the bitmap
''' resource.
''' </summary>
Class resfinderRB
End Class
<DesignTimeVisible(True)>
<ProvideProperty("TRadioButton3D", GetType(Control))> _
<System.Drawing.ToolboxBitmap(GetType(resfinderRB), "TextBoxNumeric.bmp")>
<ToolboxItemFilter("System.Windows.Forms", System.ComponentModel.ToolboxItemFilterType.Require)>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, name:="FullTrust")>
Public Class TRadioButton3D
    Inherits RadioButton

    Private components As System.ComponentModel.IContainer

#Region "Properties"

    <Browsable(True)> _
  <EditorBrowsable(EditorBrowsableState.Always)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
  <System.ComponentModel.Description("Usado Para Números Decimais.")> _
  <System.ComponentModel.Category("Behavior")> _
  Public Property BorderColor() As Color
        Get
            Return Me._borderColor
        End Get
        Set(ByVal value As Color)
            Me._borderColor = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Empty makes OnPaint draw the white and dark shadow ring whatever the checked state.
    ''' </summary>
    Private _borderColor As Color = Color.Empty

    <Browsable(True)> _
  <EditorBrowsable(EditorBrowsableState.Always)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
  <System.ComponentModel.Description("Tipo aceito para o Numeral.")> _
  <System.ComponentModel.Category("Behavior")> _
  Public Property CheckedColor() As Color
        Get
            Return Me._checkedColor
        End Get
        Set(ByVal value As Color)
            Me._checkedColor = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Empty makes the inner dot black; a non-empty value also makes a checked button draw its ring
    ''' in BorderColor.
    ''' </summary>
    Private _checkedColor As Color = Color.Empty

    <Browsable(True)> _
  <EditorBrowsable(EditorBrowsableState.Always)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
  <System.ComponentModel.Description("Aceita Negativo ou Não. Para Tipo SomenteNumero não aceita Negativo.")> _
  <System.ComponentModel.Category("Behavior")> _
  Public Property UnCheckedColor As Color
        Get
            Return Me._unCheckedColor
        End Get
        Set(ByVal value As Color)
            Me._unCheckedColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When set, an unchecked button gets a ring in this color, and the shadow is skipped unless
    ''' BorderColor is empty.
    ''' </summary>
    Private _unCheckedColor As Color = Color.Empty

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Registers the control with a designer container so the container can dispose it.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    Public Sub New()
        Me.InitializeComponent()

        Me.AutoSize = True
        ' Clicks no longer toggle Checked, so selection must be set by the owning code.
        Me.AutoCheck = False
        ' The 21-pixel minimum height leaves room for the 14-pixel circle that OnPaint centers
        ' vertically.
        Me.MinimumSize = New Size(0, 21)
        Me.Padding = New Padding(10, 0, 0, 0)
    End Sub

#End Region


    <DebuggerStepThrough()> _
  Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose, not from the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        Dim g As Graphics = pevent.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        Dim radio_width As Single = 14
        Dim circle_width As Single = 7
        ' With Height 21 the circle spans Y 3.5 to 17.5; the inner dot gets X = 0.5 + (14 - 7) / 2
        ' = 4 and Y = (21 - 7) / 2 = 7, centered in it.
        Dim outer_rect As New RectangleF With {.X = 0.5F, .Y = (Me.Height - radio_width) / 2, .Width = radio_width, .Height = radio_width}
        Dim inner_rect As New RectangleF With {.X = outer_rect.X + (outer_rect.Width - circle_width) / 2,
                                               .Y = (Me.Height - circle_width) / 2, .Width = circle_width,
                                               .Height = circle_width}

        ' The pen starts in BorderColor and is recolored below for an unchecked button with
        ' UnCheckedColor.
        Using border As New Pen(_borderColor, 1.6F)
            Using check_background As New SolidBrush(If(_checkedColor = Color.Empty, Color.Black, _checkedColor))
                Using textBrush As New SolidBrush(Me.ForeColor)

                    ' The whole surface is repainted from BackColor because this method replaces
                    ' the base painting.
                    g.Clear(Me.BackColor)

                    ' outer background fill 
                    g.FillEllipse(Brushes.White, outer_rect)

                    ' draw drop shadow
                    If _borderColor = Color.Empty OrElse (Not Checked AndAlso _unCheckedColor = Color.Empty) Then
                        ' A white ring, then a dark 180-degree arc from 135 degrees shading the
                        ' upper-left half.
                        Using whitePen As New Pen(Color.White, 1.6F), darkPen As New Pen(SystemColors.ControlDarkDark, 1.6F)
                            g.DrawEllipse(whitePen, outer_rect)
                            g.DrawArc(darkPen, outer_rect, 135, 180)
                        End Using
                    End If

                    ' draw border and background circle
                    If Checked Then
                        ' The checked ring appears only when CheckedColor is set; the dot is
                        ' always filled.
                        If _checkedColor <> Color.Empty Then g.DrawEllipse(border, outer_rect)

                        g.FillEllipse(check_background, inner_rect)
                    ElseIf _unCheckedColor <> Color.Empty Then
                        ' Reuses the same 1.6-wide pen so checked and unchecked rings match in
                        ' thickness.
                        border.Color = _unCheckedColor
                        g.DrawEllipse(border, outer_rect)
                    End If

                    ' Text starts at X = 14 + 5 + 3.5 = 22.5; with Height 21 and a measured text
                    ' height of 15, Y = (21 - 15) / 2 = 3.
                    g.DrawString(Me.Text, Me.Font, textBrush, radio_width + 5.0F + 3.5F, CSng((Me.Height - TextRenderer.MeasureText(Me.Text, Me.Font).Height) / 2))

                    If Me.Focused Then
                        ' This is the text's top Y offset, not a size; the dotted box starts one
                        ' pixel above it and is one pixel taller than the text.
                        Dim textSize As Single = CSng((Me.Height - TextRenderer.MeasureText(Me.Text, Me.Font).Height) / 2)
                        Using focusPen As New Pen(Color.Black) With {.DashStyle = DashStyle.Dot}
                            g.DrawRectangle(focusPen, radio_width + 5.0F + 3.5F, textSize - 1,
                                                                CSng(TextRenderer.MeasureText(Me.Text, Me.Font).Width), TextRenderer.MeasureText(Me.Text, Me.Font).Height + 1.0F)
                        End Using
                    End If

                End Using
            End Using
        End Using
    End Sub

End Class
