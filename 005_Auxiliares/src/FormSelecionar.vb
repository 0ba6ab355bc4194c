' A selection dialog that shows one list of code/description pairs in a grid and returns the pair
' the user picks. Before showing the form, the caller sets either an enum type or a Dictionary(Of
' Integer, String) or Hashtable, plus the sort and striping options; these are read only when the
' form loads. On Load, DesenharPreencher styles the grid, fills a hidden code column and a visible
' description column, sorts the rows and selects the first one. Enter or a double-click copies the
' current row into CodigoLista and DescricaoLista and closes the form, while Escape closes it and
' leaves those values unchanged.
Imports System.Windows.Forms
Public Class FormSelecionar
    Enum enumOrdenar
        Codigo
        Descricao
        ' Keeps the list in the order it was filled (an enum's declared order).
        Original
    End Enum

    ''' <summary>
    ''' Stays -1, with _DescricaoLista left as "", unless Sair records a confirmed row.
    ''' </summary>
    Private _CodigoLista As Integer
    Private _DescricaoLista As String
    Private _ListaEnum As Type
    Private _ListaObject As Object
    Private _Ordenar As enumOrdenar
    Private _ZebrarLista As Boolean

    Public ReadOnly Property CodigoLista As Integer
        Get
            Return _CodigoLista
        End Get
    End Property

    Public ReadOnly Property DescricaoLista As String
        Get
            Return _DescricaoLista
        End Get
    End Property

    Public WriteOnly Property ListaEnum As Type
        Set(value As Type)
            _ListaEnum = value
        End Set
    End Property

    Public WriteOnly Property ListaObject As Object
        Set(value As Object)
            _ListaObject = value
        End Set
    End Property

    Public WriteOnly Property Ordenar As enumOrdenar
        Set(value As enumOrdenar)
            _Ordenar = value
        End Set
    End Property

    Public WriteOnly Property ZebrarLista As Boolean
        Set(value As Boolean)
            _ZebrarLista = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Seleção"
        ' The size is taken after InitializeComponent, so the designer's size becomes the smallest
        ' size the user can shrink the form to.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.dgvSelecao.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        _CodigoLista = -1
        _DescricaoLista = ""

        _ListaEnum = Nothing
        _ListaObject = Nothing

        _Ordenar = enumOrdenar.Codigo

        _ZebrarLista = False
    End Sub
    Private Sub DesenharPreencher()
        Try
            ' Both columns and rows are cleared first, so the grid holds only what this method
            ' adds.
            dgvSelecao.Columns.Clear()
            dgvSelecao.Rows.Clear()
            dgvSelecao.RowHeadersVisible = False
            dgvSelecao.ColumnHeadersVisible = False
            dgvSelecao.BackgroundColor = Color.White
            dgvSelecao.ScrollBars = ScrollBars.None
            dgvSelecao.Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Bold)
            dgvSelecao.AllowUserToAddRows = False
            dgvSelecao.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            dgvSelecao.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvSelecao.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvSelecao.CellBorderStyle = DataGridViewCellBorderStyle.None
            dgvSelecao.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgvSelecao.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgvSelecao.MultiSelect = False
            dgvSelecao.ReadOnly = True

            If _ZebrarLista Then
                dgvSelecao.RowsDefaultCellStyle.BackColor = Color.Bisque
                dgvSelecao.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
            End If

            dgvSelecao.Columns.Add("codigo", "Codigo")
            dgvSelecao.Columns.Add("descricao", "Selecao")

            ' The hidden column carries the key that Sair reads back, and it is the sort column
            ' when _Ordenar is Codigo.
            dgvSelecao.Columns("codigo").Visible = False

            With dgvSelecao.Columns("descricao")
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .ReadOnly = True
                .Width = 268
            End With

            ' An enum type takes priority over ListaObject. ListaObject is matched by its exact
            ' runtime type, so a subclass, or a Dictionary with other type arguments, adds no rows
            ' and leaves the grid empty.
            If _ListaEnum IsNot Nothing AndAlso _ListaEnum.IsEnum Then
                PreencherEnum(_ListaEnum)
            ElseIf _ListaObject IsNot Nothing AndAlso _ListaObject.GetType() Is GetType(Dictionary(Of Integer, String)) Then
                PreencherDic(_ListaObject)
            ElseIf _ListaObject IsNot Nothing AndAlso _ListaObject.GetType() Is GetType(Hashtable) Then
                PreencherHash(_ListaObject)
            End If

            ' With no rows there is no sort and no selection, so Enter does nothing and only
            ' Escape closes the form.
            If dgvSelecao.Rows.Count > 0 Then
                ' The columns are named in lower case; Mono finds a column by its exact name.
                If _Ordenar <> enumOrdenar.Original Then dgvSelecao.Sort(dgvSelecao.Columns(_Ordenar.ToString().ToLower()), System.ComponentModel.ListSortDirection.Ascending)
                dgvSelecao.ClearSelection()
                dgvSelecao.Rows(0).Selected = True
                dgvSelecao.CurrentCell = dgvSelecao.Rows(0).Cells("descricao")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro (DesenharPreencher)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PreencherDic(ByVal Dic As Dictionary(Of Integer, String))
        For Each oKeyValue As KeyValuePair(Of Integer, String) In Dic
            ' Entries whose text is empty or whose key is 999999 get no row. In a Visual Basic
            ' string comparison Nothing equals "", so a Nothing description is skipped as well.
            If oKeyValue.Value <> String.Empty AndAlso oKeyValue.Key <> 999999 Then
                dgvSelecao.Rows.Add()
                dgvSelecao.Rows(dgvSelecao.Rows.Count - 1).Cells("codigo").Value = oKeyValue.Key
                dgvSelecao.Rows(dgvSelecao.Rows.Count - 1).Cells("descricao").Value = oKeyValue.Value
            End If
        Next
    End Sub
    Private Sub PreencherEnum(ByVal enumList As Type)
        Dim strValue As String

        ' GetValues returns the members sorted by their underlying value, and each member's text
        ' comes from Publicas.EnumDescription.
        For Each value As Object In [Enum].GetValues(enumList)
            strValue = Publicas.EnumDescription(value)
            If strValue <> String.Empty AndAlso CInt(value) <> 999999 Then
                dgvSelecao.Rows.Add()
                dgvSelecao.Rows(dgvSelecao.Rows.Count - 1).Cells("codigo").Value = CInt(value)
                dgvSelecao.Rows(dgvSelecao.Rows.Count - 1).Cells("descricao").Value = strValue
            End If
        Next
    End Sub
    Private Sub PreencherHash(ByVal oHash As Hashtable)
        ' A Hashtable enumerates its entries in hash order rather than insertion order, so
        ' enumOrdenar.Original gives no particular order for this source.
        Dim oIEnum As IDictionaryEnumerator = oHash.GetEnumerator()
        While oIEnum.MoveNext()
            Dim oObj As Object = oIEnum.Current
            ' oObj is typed as Object, so Key and Value are resolved late-bound against the
            ' DictionaryEntry at run time.
            If oObj.Value<>String.Empty AndAlso CInt(oObj.Key)<>999999 Then
                dgvSelecao.Rows.Add
                dgvSelecao.Rows(dgvSelecao.Rows.Count-1).Cells("codigo").Value = oObj.Key
                dgvSelecao.Rows(dgvSelecao.Rows.Count-1).Cells("descricao").Value = oObj.Value
            End If
        End While
    End Sub
    Private Sub FormSelecionar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call DesenharPreencher
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro (FormSelecionar_Load)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' bF9 True (Escape) closes the form without recording anything. False records the current row,
    ''' but only when a row is selected; otherwise the form stays open.
    ''' </summary>
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            If Not bF9 Then
                If dgvSelecao.SelectedRows.Count>0 Then
                    ' The values come from CurrentRow, which DesenharPreencher sets to the first
                    ' row. With FullRowSelect and MultiSelect off, it is the same row the user
                    ' sees highlighted.
                    _CodigoLista = CInt(dgvSelecao.Rows(dgvSelecao.CurrentRow.Index).Cells("codigo").Value)
                    _DescricaoLista = (dgvSelecao.Rows(dgvSelecao.CurrentRow.Index).Cells("descricao").Value).ToString
                Else
                    Exit Sub
                End If
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me,ex.Message, "Erro (Sair)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub dgvSelecao_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSelecao.CellDoubleClick
        Call Sair(False)
    End Sub
    Private Sub dgvSelecao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvSelecao.KeyDown
        ' Only unmodified keys act, so for example Shift+Enter or Ctrl+Escape is ignored. Nothing
        ' here compares equal to Keys.None.
        If Control.ModifierKeys = Nothing Then
            Select Case e.KeyCode
                Case Keys.Enter
                    Call Sair(False)
                Case Keys.Escape
                    Call Sair(True)
            End Select
        End If
    End Sub
End Class
