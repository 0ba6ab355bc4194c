Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>What a user needs of a screen's layout: every control the designer names is on the form, with a size, and no two input boxes side by side cover each other.</summary>
Public NotInheritable Class Leiaute

    ''' <summary>Checks oForm, already shown: each named control inside the form's client area with a non-zero size; no two sibling input controls overlapping.</summary>
    Public Shared Sub Verifica(ByVal oForm As Form)
        Dim lControles As List(Of Control) = Todos(oForm).Where(Function(c) c.Name <> "").ToList()
        Assert.NotEmpty(lControles)
        For Each oControle As Control In lControles
            Assert.True(oControle.Width > 0 AndAlso oControle.Height > 0, oControle.Name & " sem tamanho")
            Dim oArea As Rectangle = oForm.RectangleToClient(oControle.Parent.RectangleToScreen(oControle.Bounds))
            Assert.True(oForm.ClientRectangle.Contains(oArea), oControle.Name & " fora da tela: " & oArea.ToString & " em " & oForm.ClientSize.ToString)
        Next
        Dim lEntradas As List(Of Control) = lControles.Where(Function(c) TypeOf c Is TextBoxBase OrElse TypeOf c Is ListControl OrElse TypeOf c Is DataGridView OrElse
                                                                       TypeOf c Is DateTimePicker OrElse TypeOf c Is UpDownBase).ToList()
        For Each oA As Control In lEntradas
            For Each oB As Control In lEntradas
                If oA IsNot oB AndAlso oA.Parent Is oB.Parent AndAlso oA.Visible AndAlso oB.Visible Then
                    Assert.False(oA.Bounds.IntersectsWith(oB.Bounds), oA.Name & " cobre " & oB.Name)
                End If
            Next
        Next
    End Sub

    Private Shared Function Todos(ByVal oPai As Control) As IEnumerable(Of Control)
        Return oPai.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(If(TypeOf c Is DataGridView OrElse TypeOf c Is UpDownBase, Enumerable.Empty(Of Control), Todos(c))))
    End Function

End Class
