Partial Class FormCli010
    Inherits System.Windows.Forms.Form

    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents CartaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelCartao As System.Windows.Forms.Label
    Friend WithEvents SexoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MilhagemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents nr_DDDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents onlineLabel As System.Windows.Forms.Label
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents dt_nscMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents tpContComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTipoContato As System.Windows.Forms.Label
    Friend WithEvents nro_imovelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelNumero As System.Windows.Forms.Label
    Friend WithEvents tpDocComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents VInferiorFimLabel As System.Windows.Forms.Label
    Friend WithEvents VMeio2FimLabel As System.Windows.Forms.Label
    Friend WithEvents HDMeio2Label As System.Windows.Forms.Label
    Friend WithEvents VMeioFimLabel As System.Windows.Forms.Label
    Friend WithEvents VMeioLabel As System.Windows.Forms.Label
    Friend WithEvents VSuperiorLabel As System.Windows.Forms.Label
    Friend WithEvents HEMeio2Label As System.Windows.Forms.Label
    Friend WithEvents dt_incLabel As System.Windows.Forms.Label
    Friend WithEvents tipo_cliLabel As System.Windows.Forms.Label
    Friend WithEvents f12Button As System.Windows.Forms.Button
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents f8Button As System.Windows.Forms.Button
    Friend WithEvents f7Button As System.Windows.Forms.Button
    Friend WithEvents f5Button As System.Windows.Forms.Button
    Friend WithEvents f3Button As System.Windows.Forms.Button
    Friend WithEvents setorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents setorLabel As System.Windows.Forms.Label
    Friend WithEvents tipoLabel As System.Windows.Forms.Label
    Friend WithEvents nr_docTextBox As System.Windows.Forms.TextBox
    Friend WithEvents docLabel As System.Windows.Forms.Label
    Friend WithEvents nr_doc2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents inscr_estLabel As System.Windows.Forms.Label
    Friend WithEvents contatoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents contatoLabel As System.Windows.Forms.Label
    Friend WithEvents grupoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents grupoLabel As System.Windows.Forms.Label
    Friend WithEvents nr_faxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents faxLabel As System.Windows.Forms.Label
    Friend WithEvents nr_celTextBox As System.Windows.Forms.TextBox
    Friend WithEvents celularLabel As System.Windows.Forms.Label
    Friend WithEvents dataLabel As System.Windows.Forms.Label
    Friend WithEvents ufComboBox As System.Windows.Forms.ComboBox

End Class
