' Edits a customer's addresses, one row per address type, through a combo of types and the address
' fields below it. Load reads the types and all of the customer's addresses into dtEnderecos.
' Choosing a type runs Mostrar, which uses Endereco to find that type's row in the in-memory
' table. F12 inserts or updates that type and also rewrites the company name, while F5 deletes it.
' Every command gets the shared customer code as @CODCLIENTE, and each successful write reloads
' dtEnderecos, so the in-memory rows follow the database.
Imports Conexao
Imports TorneRia

''' <summary>
''' The customer's addresses by type (delivery, billing, invoicing), opened by F10 of the customer
''' register with the customer's code and company name: choosing a type shows its address, F12
''' saves it with the company name, F5 deletes it, F9 leaves.
''' </summary>
Public Class FormEnd001
    Inherits Form

    Public Shared sCodigo As String = String.Empty
    ''' <summary>
    ''' Shows in the company-name box on load, and is replaced by the saved name after a successful
    ''' F12, so the caller can read it back.
    ''' </summary>
    Public Shared sCliente As String = String.Empty

    Private ReadOnly oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Replaced by a fresh table on each Ler, so Endereco always searches the last reload.
    ''' </summary>
    Private dtEnderecos As New DataTable
    ''' <summary>
    ''' The MaxLength values cap what the user can type into each column's parameter.
    ''' </summary>
    Private ReadOnly RazaoTextBox As New TextBox With {.Name = "RazaoTextBox", .MaxLength = 50, .Width = 400}
    Private ReadOnly TipoComboBox As New ComboBox With {.Name = "TipoComboBox", .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Private ReadOnly CepTextBox As New TextBox With {.Name = "CepTextBox", .MaxLength = 8}
    Private ReadOnly EnderecoTextBox As New TextBox With {.Name = "EnderecoTextBox", .MaxLength = 50, .Width = 400}
    Private ReadOnly NumeroTextBox As New TextBox With {.Name = "NumeroTextBox", .MaxLength = 10}
    Private ReadOnly ComplementoTextBox As New TextBox With {.Name = "ComplementoTextBox", .MaxLength = 15}
    Private ReadOnly BairroTextBox As New TextBox With {.Name = "BairroTextBox", .MaxLength = 25, .Width = 250}
    Private ReadOnly MunicipioTextBox As New TextBox With {.Name = "MunicipioTextBox", .MaxLength = 30, .Width = 250}
    Private ReadOnly FoneTextBox As New TextBox With {.Name = "FoneTextBox", .MaxLength = 15}
    Private WithEvents F5Button As New Button With {.Name = "F5Button", .Text = "F5 Excluir", .Width = 100}
    Private WithEvents F9Button As New Button With {.Name = "F9Button", .Text = "F9 Sair", .Width = 100}
    Private WithEvents F12Button As New Button With {.Name = "F12Button", .Text = "F12 Gravar", .Width = 100}

    Public Sub New()
        ' The two-column panel fills row by row, so each label added next lands beside its
        ' control.
        Dim oPainel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        Dim oBotoes As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        Text = "Endereços do Cliente"
        ' KeyPreview lets the form's KeyDown see F5/F9/F12 even while a text box has focus.
        KeyPreview = True
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(620, 380)
        For Each oCampo As KeyValuePair(Of String, Control) In {New KeyValuePair(Of String, Control)("Razão Social", RazaoTextBox),
                New KeyValuePair(Of String, Control)("Tipo", TipoComboBox), New KeyValuePair(Of String, Control)("CEP", CepTextBox),
                New KeyValuePair(Of String, Control)("Endereço", EnderecoTextBox), New KeyValuePair(Of String, Control)("Número", NumeroTextBox),
                New KeyValuePair(Of String, Control)("Complemento", ComplementoTextBox), New KeyValuePair(Of String, Control)("Bairro", BairroTextBox),
                New KeyValuePair(Of String, Control)("Município", MunicipioTextBox), New KeyValuePair(Of String, Control)("Telefone", FoneTextBox)}
            oPainel.Controls.Add(New Label With {.Text = oCampo.Key, .AutoSize = True})
            oPainel.Controls.Add(oCampo.Value)
        Next
        oBotoes.Controls.AddRange({F5Button, F12Button, F9Button})
        Controls.Add(oPainel)
        Controls.Add(oBotoes)
        ' Wired by AddHandler instead of Handles, so Mostrar can also be called directly after a
        ' delete.
        AddHandler TipoComboBox.SelectedIndexChanged, AddressOf Mostrar
    End Sub

    Private Function Comando(ByVal sSql As String) As GenericCommand
        Dim oComando As New GenericCommand With {.Connection = GenericCommand.GenericConnection, .CommandText = sSql}
        oComando.Parameters.AddWithValue("@CODCLIENTE", sCodigo)
        Return oComando
    End Function

    Private Sub FormEnd001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtTipos As New DataTable
        Try
            RazaoTextBox.Text = sCliente
            ' DisplayMember and ValueMember are set, and Ler runs, before DataSource is assigned.
            ' The binding raises SelectedIndexChanged, and Mostrar must then find the addresses
            ' already loaded.
            oAdo.GenericReadSql(dtTipos, Comando(ComandoTxt.Tipo_Endereco_Cliente), "Tipos")
            TipoComboBox.DisplayMember = "DSC_TIPO_ENDERECO"
            TipoComboBox.ValueMember = "COD_TIPO_ENDERECO"
            Ler()
            TipoComboBox.DataSource = dtTipos
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormEnd001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Ler()
        dtEnderecos = New DataTable
        oAdo.GenericReadSql(dtEnderecos, Comando(ComandoTxt.Cliente_Endereco), "Endereco")
    End Sub

    ''' <summary>The address of the chosen type, or empty fields when the customer has none.</summary>
    Private Function Endereco() As DataRow
        ' During binding SelectedValue can still be the DataRowView itself. That case, like no
        ' selection, yields no row, so the fields are cleared.
        If TipoComboBox.SelectedValue Is Nothing OrElse TypeOf TipoComboBox.SelectedValue Is DataRowView Then Return Nothing
        ' Both sides go through CDec, so a type code read as text "2" and a numeric 2 still match.
        ' No match gives Nothing.
        Return dtEnderecos.AsEnumerable.FirstOrDefault(Function(r) CDec(r("COD_TIPO_ENDERECO")) = CDec(TipoComboBox.SelectedValue))
    End Function

    Private Sub Mostrar(sender As Object, e As EventArgs)
        Dim drEndereco As DataRow = Endereco()
        ' The two arrays are paired by index: aCampos(i) shows column aColunas(i), so both must
        ' keep the same order and length.
        Dim aCampos() As TextBox = {CepTextBox, EnderecoTextBox, NumeroTextBox, ComplementoTextBox, BairroTextBox, MunicipioTextBox, FoneTextBox}
        Dim aColunas() As String = {"NRO_CEP", "NOME_LOGRADOURO", "NRO_IMOVEL", "COMPL_LOGR", "BAIRRO", "MUNICIPIO", "NRO_FONE"}
        For i As Integer = 0 To aCampos.Length - 1
            ' Nothing becomes an empty string, so switching to a type with no address empties
            ' every field.
            aCampos(i).Text = If(drEndereco Is Nothing, String.Empty, drEndereco(aColunas(i)).ToString.Trim)
        Next
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim oComando As GenericCommand
        Try
            If TipoComboBox.SelectedValue Is Nothing Then Exit Sub
            If EnderecoTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Informe o Endereço !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EnderecoTextBox.Focus()
                Exit Sub
            End If
            ' An existing row for the chosen type selects the UPDATE, otherwise the INSERT. The
            ' company-name update is appended so both run as one command.
            oComando = Comando(If(Endereco() Is Nothing, ComandoTxt.Inserir_Endereco, ComandoTxt.Atualiza_Endereco) & vbNewLine & ComandoTxt.Atualiza_Razao)
            With oComando.Parameters
                ' The type code is passed under two names, one for each SQL text that may be used.
                .AddWithValue("@TIPOENDERECO", TipoComboBox.SelectedValue)
                .AddWithValue("@CODEND", TipoComboBox.SelectedValue)
                .AddWithValue("@CODIGO", sCodigo)
                .AddWithValue("@CEP", CepTextBox.Text.Trim)
                .AddWithValue("@ENDERECO", EnderecoTextBox.Text.Trim)
                .AddWithValue("@NUMERO", NumeroTextBox.Text.Trim)
                .AddWithValue("@COMPL", ComplementoTextBox.Text.Trim)
                .AddWithValue("@BAIR", BairroTextBox.Text.Trim)
                .AddWithValue("@MUN", MunicipioTextBox.Text.Trim)
                .AddWithValue("@FONE", FoneTextBox.Text.Trim)
                .AddWithValue("@NOMERAZAO", RazaoTextBox.Text.Trim)
            End With
            ' Only after a successful write is the shared name updated and the table reloaded. A
            ' second F12 on the same type then finds the row and updates it.
            If oAdo.GenericExecSqlNonQuery(oComando) Then
                sCliente = RazaoTextBox.Text.Trim
                Ler()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim oComando As GenericCommand
        Try
            ' Deleting is offered only when the chosen type has an address. The question defaults
            ' to No.
            If Endereco() Is Nothing Then Exit Sub
            If MessageBox.Show(Me, "Excluir o Endereço ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
            oComando = Comando(ComandoTxt.Deleta_Endereco)
            oComando.Parameters.AddWithValue("@CODTIPOENDERECO", TipoComboBox.SelectedValue)
            If oAdo.GenericExecSqlNonQuery(oComando) Then
                Ler()
                ' Reloading first makes Mostrar find no row, which clears the fields.
                Mostrar(Nothing, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Close()
    End Sub

    Private Sub FormEnd001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F5 : F5Button.PerformClick()
            Case Keys.F9 : F9Button.PerformClick()
            Case Keys.F12 : F12Button.PerformClick()
        End Select
    End Sub

End Class
