<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEntrega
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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEntrega))
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.F12Button = New System.Windows.Forms.Button
        Me.F9Button = New System.Windows.Forms.Button
        Me.F8Button = New System.Windows.Forms.Button
        Me.F3Button = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.VeiculoTextBox = New System.Windows.Forms.TextBox
        Me.ClienteTextBox = New System.Windows.Forms.TextBox
        Me.DependenteTextBox = New System.Windows.Forms.TextBox
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox
        Me.ComplTextBox = New System.Windows.Forms.TextBox
        Me.BairroTextBox = New System.Windows.Forms.TextBox
        Me.FoneTextBox = New System.Windows.Forms.TextBox
        Me.CidadeTextBox = New System.Windows.Forms.TextBox
        Me.ReferenciaTextBox = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.UfComboBox = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.DDDTextBox = New System.Windows.Forms.TextBox
        Me.NroTextBox = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.CepMaskTextBox = New System.Windows.Forms.MaskedTextBox
        Me.EntregadorComboBox = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Label42 = New System.Windows.Forms.Label
        Me.onlineLabel = New System.Windows.Forms.Label
        Me.CelularTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.EntregaMaskedTextBox = New System.Windows.Forms.MaskedTextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(6, 7)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 413)
        Me.Label6.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(696, 8)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 413)
        Me.Label3.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(10, 370)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(685, 2)
        Me.Label4.TabIndex = 8
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(481, 378)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(113, 35)
        Me.F12Button.TabIndex = 18
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(362, 378)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(113, 35)
        Me.F9Button.TabIndex = 17
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8Button.Image = CType(resources.GetObject("F8Button.Image"), System.Drawing.Image)
        Me.F8Button.Location = New System.Drawing.Point(243, 378)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(113, 35)
        Me.F8Button.TabIndex = 16
        Me.F8Button.Text = "F8"
        Me.F8Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(124, 378)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(113, 35)
        Me.F3Button.TabIndex = 15
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(23, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 19)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "Entregador"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(56, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 19)
        Me.Label7.TabIndex = 42
        Me.Label7.Text = "Cliente"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 126)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 19)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Dependente"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(36, 155)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 19)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = "Endereço"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(59, 185)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 19)
        Me.Label10.TabIndex = 45
        Me.Label10.Text = "Compl"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(62, 214)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 19)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "Bairro"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(55, 277)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 19)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "Cidade"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(27, 306)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 19)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Referência"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(410, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 19)
        Me.Label14.TabIndex = 49
        Me.Label14.Text = "Veículo"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(543, 185)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(43, 19)
        Me.Label15.TabIndex = 50
        Me.Label15.Text = "CEP"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(70, 246)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(48, 19)
        Me.Label16.TabIndex = 51
        Me.Label16.Text = "Fone"
        '
        'VeiculoTextBox
        '
        Me.VeiculoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.VeiculoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VeiculoTextBox.Location = New System.Drawing.Point(481, 14)
        Me.VeiculoTextBox.MaxLength = 8
        Me.VeiculoTextBox.Name = "VeiculoTextBox"
        Me.VeiculoTextBox.Size = New System.Drawing.Size(204, 26)
        Me.VeiculoTextBox.TabIndex = 1
        '
        'ClienteTextBox
        '
        Me.ClienteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ClienteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteTextBox.Location = New System.Drawing.Point(135, 94)
        Me.ClienteTextBox.MaxLength = 30
        Me.ClienteTextBox.Name = "ClienteTextBox"
        Me.ClienteTextBox.Size = New System.Drawing.Size(550, 26)
        Me.ClienteTextBox.TabIndex = 2
        '
        'DependenteTextBox
        '
        Me.DependenteTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DependenteTextBox.Enabled = False
        Me.DependenteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DependenteTextBox.Location = New System.Drawing.Point(135, 123)
        Me.DependenteTextBox.MaxLength = 30
        Me.DependenteTextBox.Name = "DependenteTextBox"
        Me.DependenteTextBox.Size = New System.Drawing.Size(550, 26)
        Me.DependenteTextBox.TabIndex = 3
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EnderecoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnderecoTextBox.Location = New System.Drawing.Point(136, 152)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(451, 26)
        Me.EnderecoTextBox.TabIndex = 4
        '
        'ComplTextBox
        '
        Me.ComplTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ComplTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComplTextBox.Location = New System.Drawing.Point(135, 182)
        Me.ComplTextBox.MaxLength = 15
        Me.ComplTextBox.Name = "ComplTextBox"
        Me.ComplTextBox.Size = New System.Drawing.Size(402, 26)
        Me.ComplTextBox.TabIndex = 6
        '
        'BairroTextBox
        '
        Me.BairroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.BairroTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BairroTextBox.Location = New System.Drawing.Point(135, 211)
        Me.BairroTextBox.MaxLength = 25
        Me.BairroTextBox.Name = "BairroTextBox"
        Me.BairroTextBox.Size = New System.Drawing.Size(402, 26)
        Me.BairroTextBox.TabIndex = 8
        '
        'FoneTextBox
        '
        Me.FoneTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FoneTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FoneTextBox.Location = New System.Drawing.Point(178, 243)
        Me.FoneTextBox.MaxLength = 10
        Me.FoneTextBox.Name = "FoneTextBox"
        Me.FoneTextBox.Size = New System.Drawing.Size(151, 26)
        Me.FoneTextBox.TabIndex = 10
        '
        'CidadeTextBox
        '
        Me.CidadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CidadeTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CidadeTextBox.Location = New System.Drawing.Point(135, 274)
        Me.CidadeTextBox.MaxLength = 30
        Me.CidadeTextBox.Name = "CidadeTextBox"
        Me.CidadeTextBox.Size = New System.Drawing.Size(305, 26)
        Me.CidadeTextBox.TabIndex = 12
        '
        'ReferenciaTextBox
        '
        Me.ReferenciaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ReferenciaTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenciaTextBox.Location = New System.Drawing.Point(135, 304)
        Me.ReferenciaTextBox.MaxLength = 200
        Me.ReferenciaTextBox.Multiline = True
        Me.ReferenciaTextBox.Name = "ReferenciaTextBox"
        Me.ReferenciaTextBox.Size = New System.Drawing.Size(550, 60)
        Me.ReferenciaTextBox.TabIndex = 14
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(6, 7)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(690, 2)
        Me.Label18.TabIndex = 65
        '
        'UfComboBox
        '
        Me.UfComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UfComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UfComboBox.Location = New System.Drawing.Point(534, 273)
        Me.UfComboBox.Name = "UfComboBox"
        Me.UfComboBox.Size = New System.Drawing.Size(151, 27)
        Me.UfComboBox.TabIndex = 13
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(465, 277)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(63, 19)
        Me.Label19.TabIndex = 160
        Me.Label19.Text = "Estado"
        '
        'DDDTextBox
        '
        Me.DDDTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DDDTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DDDTextBox.Location = New System.Drawing.Point(136, 243)
        Me.DDDTextBox.MaxLength = 3
        Me.DDDTextBox.Name = "DDDTextBox"
        Me.DDDTextBox.Size = New System.Drawing.Size(39, 26)
        Me.DDDTextBox.TabIndex = 9
        '
        'NroTextBox
        '
        Me.NroTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NroTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NroTextBox.Location = New System.Drawing.Point(634, 152)
        Me.NroTextBox.MaxLength = 5
        Me.NroTextBox.Name = "NroTextBox"
        Me.NroTextBox.Size = New System.Drawing.Size(52, 26)
        Me.NroTextBox.TabIndex = 5
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(604, 155)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(27, 19)
        Me.Label17.TabIndex = 163
        Me.Label17.Text = "Nº"
        '
        'CepMaskTextBox
        '
        Me.CepMaskTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.CepMaskTextBox.Location = New System.Drawing.Point(585, 182)
        Me.CepMaskTextBox.Mask = "00000-999"
        Me.CepMaskTextBox.Name = "CepMaskTextBox"
        Me.CepMaskTextBox.Size = New System.Drawing.Size(100, 26)
        Me.CepMaskTextBox.TabIndex = 7
        '
        'EntregadorComboBox
        '
        Me.EntregadorComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.EntregadorComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.EntregadorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EntregadorComboBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.EntregadorComboBox.FormattingEnabled = True
        Me.EntregadorComboBox.Location = New System.Drawing.Point(135, 14)
        Me.EntregadorComboBox.MaxLength = 5
        Me.EntregadorComboBox.Name = "EntregadorComboBox"
        Me.EntregadorComboBox.Size = New System.Drawing.Size(258, 27)
        Me.EntregadorComboBox.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 418)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(690, 2)
        Me.Label2.TabIndex = 164
        '
        'Label42
        '
        Label42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Label42.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Label42.ForeColor = System.Drawing.Color.Red
        Label42.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label42.Location = New System.Drawing.Point(6, 82)
        Label42.Name = "Label42"
        Label42.Size = New System.Drawing.Size(690, 3)
        Label42.TabIndex = 297
        Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'onlineLabel
        '
        Me.onlineLabel.AutoSize = True
        Me.onlineLabel.BackColor = System.Drawing.Color.Transparent
        Me.onlineLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.onlineLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.onlineLabel.ForeColor = System.Drawing.Color.Red
        Me.onlineLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.onlineLabel.Location = New System.Drawing.Point(319, 73)
        Me.onlineLabel.Name = "onlineLabel"
        Me.onlineLabel.Size = New System.Drawing.Size(66, 18)
        Me.onlineLabel.TabIndex = 299
        Me.onlineLabel.Text = "Off-Line"
        Me.onlineLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CelularTextBox
        '
        Me.CelularTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CelularTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CelularTextBox.Location = New System.Drawing.Point(505, 242)
        Me.CelularTextBox.MaxLength = 20
        Me.CelularTextBox.Name = "CelularTextBox"
        Me.CelularTextBox.Size = New System.Drawing.Size(180, 26)
        Me.CelularTextBox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(425, 245)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 19)
        Me.Label1.TabIndex = 301
        Me.Label1.Text = "Celular"
        '
        'EntregaMaskedTextBox
        '
        Me.EntregaMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntregaMaskedTextBox.Location = New System.Drawing.Point(135, 47)
        Me.EntregaMaskedTextBox.Mask = "00/00/0000"
        Me.EntregaMaskedTextBox.Name = "EntregaMaskedTextBox"
        Me.EntregaMaskedTextBox.Size = New System.Drawing.Size(100, 26)
        Me.EntregaMaskedTextBox.TabIndex = 302
        Me.EntregaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.EntregaMaskedTextBox.ValidatingType = GetType(Date)
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(18, 50)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(108, 19)
        Me.Label20.TabIndex = 303
        Me.Label20.Text = "Data Entrega"
        '
        'FormEntrega
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 424)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.EntregaMaskedTextBox)
        Me.Controls.Add(Me.CelularTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.onlineLabel)
        Me.Controls.Add(Label42)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.EntregadorComboBox)
        Me.Controls.Add(Me.CepMaskTextBox)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.NroTextBox)
        Me.Controls.Add(Me.DDDTextBox)
        Me.Controls.Add(Me.UfComboBox)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.ReferenciaTextBox)
        Me.Controls.Add(Me.CidadeTextBox)
        Me.Controls.Add(Me.FoneTextBox)
        Me.Controls.Add(Me.BairroTextBox)
        Me.Controls.Add(Me.ComplTextBox)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.DependenteTextBox)
        Me.Controls.Add(Me.ClienteTextBox)
        Me.Controls.Add(Me.VeiculoTextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(720, 463)
        Me.MinimumSize = New System.Drawing.Size(720, 463)
        Me.Name = "FormEntrega"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entrega"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents VeiculoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ClienteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DependenteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EnderecoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ComplTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BairroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CidadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReferenciaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents UfComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DDDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CepMaskTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents EntregadorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents onlineLabel As System.Windows.Forms.Label
    Friend WithEvents CelularTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EntregaMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
End Class
