' Load reads the product's codes from the first store and marks them unchanged. It then lists the
' reception codes that are not there yet. From then on, F3, F4 and double-click change only the
' in-memory table, and the row state of each change records what F12 must do. F12 turns every
' added, modified or deleted row into one statement per store and sends them together. Only after
' that succeeds are the changes accepted and the form closed.
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

''' <summary>
''' Alternate codes of one product ("F6- Alternativo" on the product screen): the codes, each under
''' a supplier, by which the product is also found. The product screen sets _sCodigo, the stores in
''' _arrLoja (several stores; the current one when empty) and, after a reception, the supplier codes
''' in lsAlt, which are listed as new codes until F12 saves them.
''' </summary>
Public Class FormPro002

    Public _sCodigo As String = String.Empty
    Public _arrLoja As New ArrayList
    Public lsAlt As New List(Of FormPro001.RecepcaoAlternativo)

    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _dtAlternativo As New DataTable

    Private Sub FormPro002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            ' Filling in the current store here means _arrLoja(0) below and the store loop in F12
            ' always have at least one entry.
            If _arrLoja.Count = 0 Then _arrLoja.Add(ProPublicas.sCodLoja)
            ' The list is read from the first store only, and F12 writes the same changes into
            ' every store of _arrLoja.
            _oComando.CommandText = StringConexao.CodigoAlternativo(_sCodigo, _arrLoja(0).ToString)
            _oAdo.GenericReadSql(_dtAlternativo, _oComando, "Alternativo", Nothing, True)
            ' Accepting here makes the rows read count as Unchanged, so F12 writes only what is
            ' added, altered or removed afterwards, including the reception codes added next.
            _dtAlternativo.AcceptChanges()
            For Each oAlt As FormPro001.RecepcaoAlternativo In lsAlt
                ' A reception code already listed is skipped. Otherwise Incluir adds it with no
                ' description. If its supplier is not registered, Incluir shows the message and
                ' leaves the code out.
                If _dtAlternativo.Select("COD_ALTERNATIVO = '" & oAlt.sCodAlt.Replace("'", "''") & "'").Length = 0 Then
                    Incluir(oAlt.sCodAlt, String.Empty, oAlt.sCodFor)
                End If
            Next
            AlternativoDataGridView.DataSource = _dtAlternativo
            For Each oColuna As DataGridViewColumn In AlternativoDataGridView.Columns
                oColuna.Visible = {"COD_ALTERNATIVO", "DSC_ALTERNATIVO", "COD_FABRICANTE", "DSC_FANTASIA"}.Contains(oColuna.Name)
            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro002_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>A code typed in the fields, listed until F12; the supplier, when given, must be registered.</summary>
    Private Function Incluir(ByVal sCodAlt As String, ByVal sDscAlt As String, ByVal sCodFab As String) As Boolean
        ' This table stays empty when no supplier is given, which sets DSC_FANTASIA to DBNull
        ' below.
        Dim dtFabricante As New DataTable
        If sCodAlt.Trim = String.Empty Then
            MessageBox.Show(Me, "Código Alternativo em Branco !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        If sCodFab.Trim <> String.Empty Then
            _oComando.CommandText = CommandProduto.VerificaFabricante(sCodFab.Trim.Replace("'", "''"))
            If Not _oAdo.GenericReadSql(dtFabricante, _oComando, "Fabricante", Nothing, True) OrElse dtFabricante.Rows.Count = 0 Then
                MessageBox.Show(Me, "Fornecedor Não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If
        ' A code already listed is overwritten rather than duplicated, so a row read from the
        ' database becomes Modified and keeps its original values for F12. Deleted rows are not
        ' matched by Select, so re-adding a removed code creates a new row.
        Dim drAlt As DataRow = _dtAlternativo.Select("COD_ALTERNATIVO = '" & sCodAlt.Trim.Replace("'", "''") & "'").FirstOrDefault
        If drAlt Is Nothing Then
            drAlt = _dtAlternativo.NewRow
            _dtAlternativo.Rows.Add(drAlt)
        End If
        drAlt("COD_ALTERNATIVO") = sCodAlt.Trim
        drAlt("DSC_ALTERNATIVO") = sDscAlt.Trim
        drAlt("COD_FABRICANTE") = sCodFab.Trim
        drAlt("DSC_FANTASIA") = If(dtFabricante.Rows.Count > 0, dtFabricante.Rows(0)("DSC_FANTASIA"), DBNull.Value)
        Return True
    End Function

    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        ' The fields are cleared only on success, so rejected input stays there to be corrected.
        If Incluir(CodigoTextBox.Text, DescricaoTextBox.Text, FornecedorTextBox.Text) Then
            CodigoTextBox.Clear() : DescricaoTextBox.Clear() : FornecedorTextBox.Clear()
        End If
        CodigoTextBox.Select()
    End Sub

    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        If AlternativoDataGridView.CurrentRow IsNot Nothing Then
            ' Deleting a row that was only added drops it from the table. A row read from the
            ' database becomes Deleted instead, and F12 issues its delete.
            CType(AlternativoDataGridView.CurrentRow.DataBoundItem, DataRowView).Row.Delete()
        End If
    End Sub

    ''' <summary>A listed code back in the fields, to be altered and listed again with F3.</summary>
    Private Sub AlternativoDataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles AlternativoDataGridView.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Dim drAlt As DataRow = CType(AlternativoDataGridView.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
        CodigoTextBox.Text = drAlt("COD_ALTERNATIVO").ToString
        DescricaoTextBox.Text = drAlt("DSC_ALTERNATIVO").ToString
        FornecedorTextBox.Text = drAlt("COD_FABRICANTE").ToString
    End Sub

    ''' <summary>The listed changes written in every store of _arrLoja, in one transaction.</summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sSql As String = String.Empty
        Try
            ' Each row is written once per store. Unchanged rows produce no statement.
            For Each drAlt As DataRow In _dtAlternativo.Rows
                For Each sLoja As String In _arrLoja
                    Select Case drAlt.RowState
                        Case DataRowState.Deleted
                            ' A deleted row's values can only be read through the Original
                            ' version, since its current values are inaccessible.
                            sSql &= CommandProduto.Delete_Codigo_Alternativo(_sCodigo, drAlt("COD_ALTERNATIVO", DataRowVersion.Original).ToString,
                                                                            drAlt("COD_FABRICANTE", DataRowVersion.Original).ToString, sLoja) & vbNewLine
                        Case DataRowState.Added, DataRowState.Modified
                            ' An added row has no Original version, so its current code and
                            ' supplier stand in as the previous ones. For example, changing code
                            ' X1 from supplier 10 to 20 passes X1 and 20 as new and X1 and 10 as
                            ' previous.
                            Dim oAnterior As DataRowVersion = If(drAlt.RowState = DataRowState.Added, DataRowVersion.Current, DataRowVersion.Original)
                            sSql &= CommandProduto.Codigo_Alternativo(_sCodigo, drAlt("COD_ALTERNATIVO").ToString, drAlt("DSC_ALTERNATIVO").ToString,
                                                                      drAlt("COD_FABRICANTE").ToString, drAlt("COD_ALTERNATIVO", oAnterior).ToString,
                                                                      drAlt("COD_FABRICANTE", oAnterior).ToString, sLoja)
                    End Select
                Next
            Next
            ' With nothing changed, the form closes without asking.
            If sSql = String.Empty Then
                Close()
            ElseIf MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                _oComando.CommandText = sSql
                ' The whole batch goes in one command. Accepting only on success leaves the row
                ' states intact after a failure, so F12 can be retried.
                If _oAdo.GenericExecSqlNonQuery(_oComando, True) Then
                    _dtAlternativo.AcceptChanges()
                    Close()
                Else
                    MessageBox.Show(Me, "Não Foi Possível Gravar os Códigos Alternativos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Close()
    End Sub

    ''' <summary>
    ''' Keys go through PerformClick, so they run the same handlers as the buttons.
    ''' </summary>
    Private Sub FormPro002_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F3 : F3Button.PerformClick()
            Case Keys.F4 : F4Button.PerformClick()
            Case Keys.F9, Keys.Escape : F9Button.PerformClick()
            Case Keys.F12 : F12Button.PerformClick()
        End Select
    End Sub

End Class
