<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInv001
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ProdutoDataGridView As DataGridView
    Friend WithEvents Label9 As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents F12ConfirmaButton As Button
    Friend WithEvents F9SairButton As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents ProdutoLabel As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Atributo1Label As Label
    Friend WithEvents EnderecoLabel As Label
    Friend WithEvents Atributo2Label As Label
    Friend WithEvents EstoqueLabel As Label
    Friend WithEvents EstLabel As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents MinLabel As Label
    Friend WithEvents DemLabel As Label
    Friend WithEvents EstDemCheckBox As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents VencCheckBox As CheckBox
    Friend WithEvents Label32 As Label
    Friend WithEvents TotInfLabel As Label
    Friend WithEvents VlrInformadoLabel As Label
    Friend WithEvents TotCatLabel As Label
    Friend WithEvents QtdTextBox As TextBox
    Friend WithEvents MinTextBox As TextBox
    Friend WithEvents DemTextBox As TextBox
    Friend WithEvents VlrEstoqueLabel As Label
    Friend WithEvents CatalogoTextBox As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents PaginaComboBox As ComboBox
    Friend WithEvents CodProdutoTextBox As TextBox
    Friend WithEvents CodProdutoLabel As Label
    Friend WithEvents AtalhoLabel As Label
    Friend WithEvents VlrDiferencaLabel As Label
    Friend WithEvents DifLabel As Label
    Friend WithEvents MsgLabel As Label
    Friend WithEvents Timer1 As Timer
End Class
