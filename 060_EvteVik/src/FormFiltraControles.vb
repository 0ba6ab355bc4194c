''' <summary>
''' Lets the user search the controls of another form and jump to one of them. On Load it walks the
''' control tree of oFormControles into a nested list of Controle and sorts every level by TabIndex.
''' Typing rebuilds a TreeView holding only the matching controls. Selecting a leaf finds the
''' control by name, opens any tab pages that hold it, focuses it and paints it CornflowerBlue. The
''' original color is restored on the next selection, on a text change or on close. oFormControles
''' must be set before the form loads, or the window closes itself.
''' </summary>
Public Class FormFiltraControles

#Region "Variaveis"
    ''' <summary>
    ''' The form whose controls are searched and highlighted.
    ''' </summary>
    Public oFormControles As Form

    Private oControle As List(Of Controle)
    ''' <summary>
    ''' The control currently painted as the highlight, with its original BackColor in the next
    ''' field, so the color can be put back.
    ''' </summary>
    Private oControleSelected As Control = Nothing
    Private oControleColorSave As Color = Nothing

#End Region

    Public Sub New()
        InitializeComponent()

        'Titulo
        Me.Text = "Localizar"
        Me.ShowIcon = False

        'Centraliza
        Me.StartPosition = FormStartPosition.CenterScreen

        'Redimensionar
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.TopMost = True

        'Labelpesquisa
        Me.LabelPesquisa.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top

        'Textbox Pesquisar
        Me.TextBoxPesquisa.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top

        'TreeView
        Me.TreeViewFiltro.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Containers are always added and recursed into. A leaf is kept only if it is a tab stop and
    ''' not a Button. Lists are created lazily, so an empty level stays Nothing.
    ''' </summary>
    Private Sub ComponentsList(ByRef oControls As Control.ControlCollection, ByRef oControles As List(Of Controle))
        For Each oItem As Control In oControls
            If oItem.Controls IsNot Nothing AndAlso oItem.Controls.Count > 0 Then
                If oControles Is Nothing Then oControles = New List(Of Controle)

                oControles.Add(New Controle With {.Component = oItem, .TabIndex = oItem.TabIndex})

                ' Passing the new item's oComponentChild field ByRef lets the recursive call
                ' create and fill that field.
                ComponentsList(oItem.Controls, oControles.Item(oControles.Count - 1).oComponentChild)
            ElseIf oItem.TabStop = True AndAlso Not TypeOf oItem Is Button Then
                If oControles Is Nothing Then oControles = New List(Of Controle)

                oControles.Add(New Controle With {.Component = oItem, .TabIndex = oItem.TabIndex})
            End If
        Next
    End Sub

    Private Sub ComponentsListOrder(ByRef oControles As List(Of Controle))
        ' OrderBy is stable, so controls with equal TabIndex keep their discovery order.
        oControles = oControles.OrderBy(Function(oIndex) oIndex.TabIndex).ToList

        ComponentsListOrderChild(oControles)
    End Sub

    ''' <summary>
    ''' Sorts each child list through its field ByRef, recursing together with ComponentsListOrder
    ''' down the whole tree.
    ''' </summary>
    Private Sub ComponentsListOrderChild(ByRef oControles As List(Of Controle))
        For Each oItem In oControles
            If oItem.oComponentChild IsNot Nothing AndAlso oItem.oComponentChild.Count > 0 Then
                ComponentsListOrder(oItem.oComponentChild)
            End If
        Next
    End Sub

    Private Sub ComponentsListOrderTreeView(ByRef oControles As List(Of Controle), oNode As TreeNode, sFiltro As String)
        sFiltro = If(sFiltro, "").Trim

        For Each oItem In oControles
            If oItem.oComponentChild IsNot Nothing AndAlso oItem.oComponentChild.Count > 0 Then
                Dim oNodeFolder As TreeNode
                ' A container without text gets no folder node; its children go straight into the
                ' current node.
                If oItem.Component.Text <> "" Then
                    oNodeFolder = oNode.Nodes.Add(oItem.TabIndex.ToString, If(oItem.Component.Text <> "", oItem.Component.Text, oItem.Component.Name))
                Else
                    oNodeFolder = oNode
                End If

                ComponentsListOrderTreeView(oItem.oComponentChild, oNodeFolder, sFiltro)
            ElseIf sFiltro = "" OrElse IsComponent(oItem.Component.Name, sFiltro) OrElse IsComponent(oItem.Component.Text, sFiltro) Then
                ' The node text is the control Name, which SelectControle later passes to
                ' Controls.Find.
                oNode.Nodes.Add(oItem.TabIndex.ToString, oItem.Component.Name)
                ' "NA" marks the leaf and its direct parent as kept; untagged folders are pruned
                ' by RemoveEmptyFolderNodes.
                oNode.Tag = "NA"
                oNode.Nodes(oNode.Nodes.Count - 1).Tag = "NA"
            End If
        Next
    End Sub

    Private Sub DesenharTela(oControls As List(Of Controle), sFiltro As String)
        sFiltro = If(sFiltro, "").Trim

        'Preenchendo dados
        Me.TreeViewFiltro.Nodes.Clear()

        ' The root is tagged "NA" so pruning never removes it, even when nothing matches.
        Dim oNode As TreeNode = Me.TreeViewFiltro.Nodes.Add("-1", If(Me.oFormControles.Text.Trim <> "", Me.oFormControles.Text.Trim, "Campos"))
        oNode.Tag = "NA"

        'Libera
        ComponentsListOrderTreeView(oControle, oNode, sFiltro)
        RemoveEmptyFolderNodes(Me.TreeViewFiltro.Nodes)
        Me.TreeViewFiltro.ExpandAll()
    End Sub

    Private Sub SelectControle(sNodeText As String, oControle As List(Of Controle))
        Dim oInspect = Me.oFormControles.Controls.Find(sNodeText, True).FirstOrDefault

        'Desmarca
        If oControleSelected IsNot Nothing Then
            oControleSelected.BackColor = oControleColorSave

            oControleSelected = Nothing
            oControleColorSave = Nothing
        End If

        'Marca
        If oInspect IsNot Nothing Then

            ' Holds the found control first, then its parents outward, excluding the form itself.
            Dim lpControls As New List(Of Control)
            GetControlsCollection(oInspect, lpControls)

            ' Walks from the outermost container inward. For a TextBox on TabPage2 in TabControl1,
            ' index 2 selects TabControl1 and sets TabPage2 as its SelectedTab, index 1 is
            ' skipped, and index 0 focuses the TextBox.
            For iIndex As Integer = lpControls.Count - 1 To 0 Step -1
                Dim oItem As Control = lpControls(iIndex)
                If Not TypeOf oItem Is TabPage Then
                    oItem.Select()
                    oItem.Focus()

                    If iIndex - 1 > -1 AndAlso TypeOf lpControls(iIndex - 1) Is TabPage Then
                        DirectCast(oItem, TabControl).SelectedTab = DirectCast(lpControls(iIndex - 1), TabPage)
                    End If

                    Me.oFormControles.Refresh()
                End If
            Next

            oFormControles.ActiveControl = lpControls(0)

            oControleSelected = oFormControles.ActiveControl
            oControleColorSave = oFormControles.ActiveControl.BackColor

            oFormControles.ActiveControl.BackColor = Color.CornflowerBlue
        End If
    End Sub

    ''' <summary>
    ''' Stops at the control with no Parent, so the top form is never added.
    ''' </summary>
    Public Sub GetControlsCollection(ByVal root As Control, ByRef AllControls As List(Of Control))
        If root.Parent IsNot Nothing Then
            AllControls.Add(root)
            GetControlsCollection(root.Parent, AllControls)
        End If
    End Sub

    Private Function IsComponent(sName As String, sFiltro As String) As Boolean
        IsComponent = False

        ' Any word matches, ignoring case, and blank words from repeated spaces are skipped. "nome
        ' cpf" matches "TextBoxCPF".
        For Each x In sFiltro.Split(" "c)
            If x.Trim <> "" AndAlso sName.IndexOf(x, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                IsComponent = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Walks backward so RemoveAt does not shift nodes not yet visited. Children are pruned first,
    ''' so a folder left empty by its pruned subfolders is removed too.
    ''' </summary>
    Private Sub RemoveEmptyFolderNodes(nc As TreeNodeCollection)
        Dim index = nc.Count - 1

        Do While index >= 0
            If nc.Item(index).Nodes.Count > 0 Then RemoveEmptyFolderNodes(nc.Item(index).Nodes)

            If nc.Item(index).Nodes.Count = 0 Then
                If nc.Item(index).Tag Is Nothing OrElse nc.Item(index).Tag.ToString <> "NA" Then
                    nc.RemoveAt(index)
                End If
            End If

            index -= 1
        Loop
    End Sub

    Private Sub FormFiltraControles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        oControle = Nothing
        ' The list stays Nothing if the form is missing or no control qualifies, and the window
        ' then closes.
        If Me.oFormControles IsNot Nothing AndAlso Me.oFormControles.Controls.Count > 0 Then
            ComponentsList(Me.oFormControles.Controls, oControle)
            ComponentsListOrder(oControle)
        End If

        If oControle Is Nothing Then
            Me.Close()
        End If
    End Sub

    Private Sub TextBoxPesquisa_TextChanged(sender As Object, e As EventArgs) Handles TextBoxPesquisa.TextChanged
        If oControleSelected IsNot Nothing Then
            oControleSelected.BackColor = oControleColorSave

            oControleSelected = Nothing
            oControleColorSave = Nothing
        End If

        ' Three or more characters rebuild the tree, one or two leave it unchanged, and an empty
        ' box clears it.
        If TextBoxPesquisa.Text.Length >= 3 Then
            DesenharTela(oControle, TextBoxPesquisa.Text.Trim)
        ElseIf TextBoxPesquisa.Text.Length < 1 Then
            TreeViewFiltro.Nodes.Clear()
        End If
    End Sub

    Private Sub TreeViewFiltro_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewFiltro.AfterSelect
        Dim sNodeText As String = e.Node.Text

        sNodeText = If(sNodeText, "").Trim

        If sNodeText <> "" Then
            SelectControle(sNodeText, oControle)
        End If
    End Sub

    Private Sub FormFiltraControles_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If oControleSelected IsNot Nothing Then
            oControleSelected.BackColor = oControleColorSave

            oControleSelected = Nothing
            oControleColorSave = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Yields the root, then its descendants level by level, breadth-first, enumerated lazily.
    ''' </summary>
    Private Iterator Function GetControlHierarchy(root As Control) As IEnumerable(Of Control)
        Dim oQueue As New Queue(Of Control)
        oQueue.Enqueue(root)

        Do
            Dim oAtual As Control = oQueue.Dequeue()
            Yield oAtual

            For Each oChild In oAtual.Controls.OfType(Of Control)()
                oQueue.Enqueue(oChild)
            Next
        Loop While oQueue.Count > 0
    End Function

End Class

''' <summary>
''' A node of the control tree built by ComponentsList; oComponentChild stays Nothing when no child
''' qualified.
''' </summary>
Friend Class Controle
    Public Component As Control
    Public TabIndex As Integer

    Public oComponentChild As List(Of Controle)
End Class

Friend Class Controles
    Public Component As String
    Public TabIndex As Integer
End Class
