Imports System.Drawing.Drawing2D

''' <summary>
''' The sale screens' product grid: a DataGridView whose background, where no row covers it, is a
''' gradient from BackgroundColor to BackgroundColor2 in GradientMode (plain BackgroundColor while
''' BackgroundColor2 is empty), under the BackgroundImage the screens set.
''' </summary>
Public Class MyDataGridView
    Inherits DataGridView

    Public Property BackgroundColor2 As Color = Color.Empty
    Public Property GradientMode As LinearGradientMode = LinearGradientMode.Horizontal

    Protected Overrides Sub PaintBackground(graphics As Graphics, clipBounds As Rectangle, gridBounds As Rectangle)
        If BackgroundColor2.IsEmpty OrElse gridBounds.Width <= 0 OrElse gridBounds.Height <= 0 Then
            MyBase.PaintBackground(graphics, clipBounds, gridBounds)
            Return
        End If
        Using oPincel As New LinearGradientBrush(gridBounds, BackgroundColor, BackgroundColor2, GradientMode)
            graphics.FillRectangle(oPincel, gridBounds)
        End Using
        If BackgroundImage IsNot Nothing Then graphics.DrawImage(BackgroundImage, gridBounds)
    End Sub
End Class
