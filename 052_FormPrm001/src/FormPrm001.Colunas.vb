' Defines fixed column positions for two grids and handles events that keep the form's table
' search, e-commerce and pricing-mode controls consistent. Colunas indexes the product grid and
' ColunasLinha the line grid. The surcharge box's enabled state follows one rule, re-evaluated
' from both the e-commerce combo and the final-price radio button so either change keeps it
' current. Some handlers catch exceptions and show them in a message box instead of letting them
' escape.
Option Explicit On
Option Infer Off
Option Strict On

Imports Auxiliares
Imports clseCommerce.eCommerce
Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values are column indexes, so their order must match the order the product grid's columns
    ''' are created in.
    ''' </summary>
    Public Enum Colunas As Integer
        Codigo = 0
        Descricao = 1
        Estoque = 2
        Fabricante = 3
        Custo = 4
        compra = 5
        margem = 6
        venda = 7
        Compre = 8
        Pague = 9
        Desconto = 10
        Final_visual = 11
        Final = 12
        Sel = 13
        Linha = 14
        Atributo1 = 15
        Atributo2 = 16
        CompreAnt = 17
        PagueAnt = 18
    End Enum

    ''' <summary>
    ''' Column indexes for the grid used in line mode.
    ''' </summary>
    Public Enum ColunasLinha As Integer
        Codigo = 0
        Linha = 1
        Desconto = 2
        Sel = 3
    End Enum

    Private Sub Tabela1TextBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles Tabela1TextBox.Validated
        Try
            ' Searches only when no promotion row is loaded, the text is not blank after trimming
            ' and _bAddTab is off, so validation does not reload a table over existing data.
            If _drPromo Is Nothing AndAlso Trim(Tabela1TextBox.Text) <> String.Empty AndAlso
                Not _bAddTab Then
                PesquisaTabela()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Tabela1TextBox_Validated",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub TextBoxECAcrescimo_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxECAcrescimo.Leave
        ' Leaving the box always replaces its text with FormatDec applied to "0" with two
        ' decimals, whatever was typed.
        TextBoxECAcrescimo.Text = Publicas.objAUX.FormatDec("0", 2, True)
    End Sub
    Private Sub ComboBoxeCommerce_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxeCommerce.SelectionChangeCommitted
        ' Index 0 counts as no e-commerce, so any higher index colors the label red and checks
        ' EcommCheckBox.
        LabeleCommerce.ForeColor = If(ComboBoxeCommerce.SelectedIndex > 0, Drawing.Color.Red, Drawing.Color.Black)
        EcommCheckBox.Checked = (ComboBoxeCommerce.SelectedIndex > 0)
        ' The surcharge needs an index above 1, so index 1 shows e-commerce as active but keeps
        ' the box disabled.
        TextBoxECAcrescimo.Enabled = PrecoFinalRadioButton.Checked AndAlso
                                     ComboBoxeCommerce.Enabled AndAlso
                                     ComboBoxeCommerce.SelectedIndex > 1
    End Sub

    Private Sub EcommCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' In line mode the checkbox color is left unchanged.
            If Me.LinhaRadioButton.Checked = True Then Exit Sub

            If Me.EcommCheckBox.Checked = True Then
                Me.EcommCheckBox.ForeColor = Drawing.Color.Red
            Else
                Me.EcommCheckBox.ForeColor = Drawing.Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EcommCheckBox_CheckedChanged",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub LinhaRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LinhaRadioButton.CheckedChanged
        Try

            If LinhaRadioButton.Checked = False Then
                ' Columns("Produto") returns Nothing when the column is missing, so IndexOf gives
                ' -1 and the grid's columns are cleared before Habilita runs.
                If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Produto")) < 0 Then
                    ProdutoDataGridView.Columns.Clear()
                End If
                Habilita()
            End If
            ' Runs on both checking and unchecking, since CheckedChanged fires for each.
            VerificaCampo()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LinhaRadioButton_CheckedChanged",
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecoFinalRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrecoFinalRadioButton.CheckedChanged
        ' Same rule as in the combo handler, so switching pricing mode also updates the surcharge
        ' box.
        TextBoxECAcrescimo.Enabled = PrecoFinalRadioButton.Checked AndAlso
                                    ComboBoxeCommerce.Enabled AndAlso
                                    ComboBoxeCommerce.SelectedIndex > 1
    End Sub
End Class
