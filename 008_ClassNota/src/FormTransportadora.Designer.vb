Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTransportadora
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

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTransportadora))
        Me.LabelCNPJCPF = New System.Windows.Forms.Label()
        Me.TextBoxNomeRzSocial = New System.Windows.Forms.TextBox()
        Me.TextBoxPlacaVeiculo = New System.Windows.Forms.TextBox()
        Me.LabelPlacaVeiculo = New System.Windows.Forms.Label()
        Me.TextBoxMunicipio = New System.Windows.Forms.TextBox()
        Me.TextBoxEndereco = New System.Windows.Forms.TextBox()
        Me.LabelMunicipio = New System.Windows.Forms.Label()
        Me.LabelEndereco = New System.Windows.Forms.Label()
        Me.LabelValorFrete = New System.Windows.Forms.Label()
        Me.LabelQtde = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineTop = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelUF = New System.Windows.Forms.Label()
        Me.LabelIE = New System.Windows.Forms.Label()
        Me.ComboBoxUF = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUFVeiculo = New System.Windows.Forms.ComboBox()
        Me.LabelRNTRC = New System.Windows.Forms.Label()
        Me.LabelUFVeiculo = New System.Windows.Forms.Label()
        Me.ComboBoxModalidadeFrete = New System.Windows.Forms.ComboBox()
        Me.LabelModalidadeFrete = New System.Windows.Forms.Label()
        Me.LinkLabelTransportadorPadrao = New System.Windows.Forms.LinkLabel()
        Me.CheckBoxPadrao = New System.Windows.Forms.CheckBox()
        Me.LabelPesoBruto = New System.Windows.Forms.Label()
        Me.LabelPesoLiquido = New System.Windows.Forms.Label()
        Me.TextBoxEspecie = New System.Windows.Forms.TextBox()
        Me.LabelEspecie = New System.Windows.Forms.Label()
        Me.TextBoxMarca = New System.Windows.Forms.TextBox()
        Me.LabelMarca = New System.Windows.Forms.Label()
        Me.TextBoxNumero = New System.Windows.Forms.TextBox()
        Me.LabelNumero = New System.Windows.Forms.Label()
        Me.RichTextBoxLacres = New System.Windows.Forms.RichTextBox()
        Me.LabelLacres = New System.Windows.Forms.Label()
        Me.LabelDadosAdicionais = New System.Windows.Forms.Label()
        Me.RichTextBoxDadosAdicionais = New System.Windows.Forms.RichTextBox()
        Me.TextBoxIE = New System.Windows.Forms.TextBox()
        Me.LabelOutrasDespesas = New System.Windows.Forms.Label()
        Me.EditOutrasDespesas = New ZenreRa.TEdit(Me.components)
        Me.EditPesoLiquido = New ZenreRa.TEdit(Me.components)
        Me.EditPesoBruto = New ZenreRa.TEdit(Me.components)
        Me.EditRNTRC = New ZenreRa.TEdit(Me.components)
        Me.EditQtde = New ZenreRa.TEdit(Me.components)
        Me.EditValorFrete = New ZenreRa.TEdit(Me.components)
        Me.EditCNPJCPF = New ZenreRa.TEdit(Me.components)
        Me.SuspendLayout()
        '
        'LabelCNPJCPF
        '
        Me.LabelCNPJCPF.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelCNPJCPF.AutoSize = True
        Me.LabelCNPJCPF.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCNPJCPF.Location = New System.Drawing.Point(428, 19)
        Me.LabelCNPJCPF.Name = "LabelCNPJCPF"
        Me.LabelCNPJCPF.Size = New System.Drawing.Size(69, 15)
        Me.LabelCNPJCPF.TabIndex = 3
        Me.LabelCNPJCPF.Text = "CNPJ / CPF"
        Me.LabelCNPJCPF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxNomeRzSocial
        '
        Me.TextBoxNomeRzSocial.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxNomeRzSocial.Location = New System.Drawing.Point(143, 18)
        Me.TextBoxNomeRzSocial.MaxLength = 200
        Me.TextBoxNomeRzSocial.Name = "TextBoxNomeRzSocial"
        Me.TextBoxNomeRzSocial.Size = New System.Drawing.Size(278, 20)
        Me.TextBoxNomeRzSocial.TabIndex = 2
        '
        'TextBoxPlacaVeiculo
        '
        Me.TextBoxPlacaVeiculo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextBoxPlacaVeiculo.Location = New System.Drawing.Point(18, 107)
        Me.TextBoxPlacaVeiculo.MaxLength = 200
        Me.TextBoxPlacaVeiculo.Name = "TextBoxPlacaVeiculo"
        Me.TextBoxPlacaVeiculo.Size = New System.Drawing.Size(97, 20)
        Me.TextBoxPlacaVeiculo.TabIndex = 14
        '
        'LabelPlacaVeiculo
        '
        Me.LabelPlacaVeiculo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelPlacaVeiculo.AutoSize = True
        Me.LabelPlacaVeiculo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPlacaVeiculo.Location = New System.Drawing.Point(15, 89)
        Me.LabelPlacaVeiculo.Name = "LabelPlacaVeiculo"
        Me.LabelPlacaVeiculo.Size = New System.Drawing.Size(100, 15)
        Me.LabelPlacaVeiculo.TabIndex = 13
        Me.LabelPlacaVeiculo.Text = "Placa do Veículo"
        Me.LabelPlacaVeiculo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxMunicipio
        '
        Me.TextBoxMunicipio.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxMunicipio.Location = New System.Drawing.Point(258, 61)
        Me.TextBoxMunicipio.MaxLength = 200
        Me.TextBoxMunicipio.Name = "TextBoxMunicipio"
        Me.TextBoxMunicipio.Size = New System.Drawing.Size(182, 20)
        Me.TextBoxMunicipio.TabIndex = 8
        '
        'TextBoxEndereco
        '
        Me.TextBoxEndereco.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxEndereco.Location = New System.Drawing.Point(18, 61)
        Me.TextBoxEndereco.MaxLength = 200
        Me.TextBoxEndereco.Name = "TextBoxEndereco"
        Me.TextBoxEndereco.Size = New System.Drawing.Size(231, 20)
        Me.TextBoxEndereco.TabIndex = 6
        '
        'LabelMunicipio
        '
        Me.LabelMunicipio.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelMunicipio.AutoSize = True
        Me.LabelMunicipio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMunicipio.Location = New System.Drawing.Point(255, 43)
        Me.LabelMunicipio.Name = "LabelMunicipio"
        Me.LabelMunicipio.Size = New System.Drawing.Size(61, 15)
        Me.LabelMunicipio.TabIndex = 7
        Me.LabelMunicipio.Text = "Município"
        Me.LabelMunicipio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEndereco
        '
        Me.LabelEndereco.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelEndereco.AutoSize = True
        Me.LabelEndereco.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEndereco.Location = New System.Drawing.Point(15, 43)
        Me.LabelEndereco.Name = "LabelEndereco"
        Me.LabelEndereco.Size = New System.Drawing.Size(61, 15)
        Me.LabelEndereco.TabIndex = 5
        Me.LabelEndereco.Text = "Endereço"
        Me.LabelEndereco.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelValorFrete
        '
        Me.LabelValorFrete.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelValorFrete.AutoSize = True
        Me.LabelValorFrete.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelValorFrete.Location = New System.Drawing.Point(479, 89)
        Me.LabelValorFrete.Name = "LabelValorFrete"
        Me.LabelValorFrete.Size = New System.Drawing.Size(68, 15)
        Me.LabelValorFrete.TabIndex = 21
        Me.LabelValorFrete.Text = "Valor Frete"
        Me.LabelValorFrete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelQtde
        '
        Me.LabelQtde.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelQtde.AutoSize = True
        Me.LabelQtde.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelQtde.Location = New System.Drawing.Point(15, 132)
        Me.LabelQtde.Name = "LabelQtde"
        Me.LabelQtde.Size = New System.Drawing.Size(34, 15)
        Me.LabelQtde.TabIndex = 23
        Me.LabelQtde.Text = "Qtde"
        Me.LabelQtde.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(311, 366)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 45
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(219, 366)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 44
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(7, 10)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(601, 2)
        Me.lblTopLine.TabIndex = 0
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(7, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 395)
        Me.lblLeftLine.TabIndex = 1
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(608, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(1, 395)
        Me.lblRightLine.TabIndex = 46
        '
        'lblMiddleLineTop
        '
        Me.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineTop.Location = New System.Drawing.Point(8, 262)
        Me.lblMiddleLineTop.Name = "lblMiddleLineTop"
        Me.lblMiddleLineTop.Size = New System.Drawing.Size(601, 2)
        Me.lblMiddleLineTop.TabIndex = 39
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(7, 358)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(601, 2)
        Me.lblMiddleLineBottom.TabIndex = 42
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(8, 404)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(601, 2)
        Me.lblBottomLine.TabIndex = 47
        '
        'LabelUF
        '
        Me.LabelUF.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelUF.AutoSize = True
        Me.LabelUF.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUF.Location = New System.Drawing.Point(445, 43)
        Me.LabelUF.Name = "LabelUF"
        Me.LabelUF.Size = New System.Drawing.Size(21, 15)
        Me.LabelUF.TabIndex = 9
        Me.LabelUF.Text = "UF"
        Me.LabelUF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelIE
        '
        Me.LabelIE.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelIE.AutoSize = True
        Me.LabelIE.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIE.Location = New System.Drawing.Point(499, 43)
        Me.LabelIE.Name = "LabelIE"
        Me.LabelIE.Size = New System.Drawing.Size(17, 15)
        Me.LabelIE.TabIndex = 11
        Me.LabelIE.Text = "IE"
        Me.LabelIE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxUF
        '
        Me.ComboBoxUF.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ComboBoxUF.FormattingEnabled = True
        Me.ComboBoxUF.Location = New System.Drawing.Point(448, 61)
        Me.ComboBoxUF.Name = "ComboBoxUF"
        Me.ComboBoxUF.Size = New System.Drawing.Size(45, 21)
        Me.ComboBoxUF.TabIndex = 10
        '
        'ComboBoxUFVeiculo
        '
        Me.ComboBoxUFVeiculo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComboBoxUFVeiculo.FormattingEnabled = True
        Me.ComboBoxUFVeiculo.Location = New System.Drawing.Point(125, 107)
        Me.ComboBoxUFVeiculo.Name = "ComboBoxUFVeiculo"
        Me.ComboBoxUFVeiculo.Size = New System.Drawing.Size(45, 21)
        Me.ComboBoxUFVeiculo.TabIndex = 16
        '
        'LabelRNTRC
        '
        Me.LabelRNTRC.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelRNTRC.AutoSize = True
        Me.LabelRNTRC.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRNTRC.Location = New System.Drawing.Point(176, 89)
        Me.LabelRNTRC.Name = "LabelRNTRC"
        Me.LabelRNTRC.Size = New System.Drawing.Size(87, 15)
        Me.LabelRNTRC.TabIndex = 17
        Me.LabelRNTRC.Text = "RNTRC (ANTT)"
        Me.LabelRNTRC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelUFVeiculo
        '
        Me.LabelUFVeiculo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelUFVeiculo.AutoSize = True
        Me.LabelUFVeiculo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUFVeiculo.Location = New System.Drawing.Point(122, 89)
        Me.LabelUFVeiculo.Name = "LabelUFVeiculo"
        Me.LabelUFVeiculo.Size = New System.Drawing.Size(21, 15)
        Me.LabelUFVeiculo.TabIndex = 15
        Me.LabelUFVeiculo.Text = "UF"
        Me.LabelUFVeiculo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxModalidadeFrete
        '
        Me.ComboBoxModalidadeFrete.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxModalidadeFrete.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModalidadeFrete.FormattingEnabled = True
        Me.ComboBoxModalidadeFrete.Location = New System.Drawing.Point(322, 107)
        Me.ComboBoxModalidadeFrete.Name = "ComboBoxModalidadeFrete"
        Me.ComboBoxModalidadeFrete.Size = New System.Drawing.Size(154, 22)
        Me.ComboBoxModalidadeFrete.TabIndex = 20
        '
        'LabelModalidadeFrete
        '
        Me.LabelModalidadeFrete.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelModalidadeFrete.AutoSize = True
        Me.LabelModalidadeFrete.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelModalidadeFrete.Location = New System.Drawing.Point(319, 89)
        Me.LabelModalidadeFrete.Name = "LabelModalidadeFrete"
        Me.LabelModalidadeFrete.Size = New System.Drawing.Size(121, 15)
        Me.LabelModalidadeFrete.TabIndex = 19
        Me.LabelModalidadeFrete.Text = "Modalidade do Frete"
        Me.LabelModalidadeFrete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LinkLabelTransportadorPadrao
        '
        Me.LinkLabelTransportadorPadrao.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LinkLabelTransportadorPadrao.AutoSize = True
        Me.LinkLabelTransportadorPadrao.Location = New System.Drawing.Point(15, 21)
        Me.LinkLabelTransportadorPadrao.Name = "LinkLabelTransportadorPadrao"
        Me.LinkLabelTransportadorPadrao.Size = New System.Drawing.Size(124, 13)
        Me.LinkLabelTransportadorPadrao.TabIndex = 1
        Me.LinkLabelTransportadorPadrao.TabStop = True
        Me.LinkLabelTransportadorPadrao.Text = "Nome/Razão Social (F2)"
        '
        'CheckBoxPadrao
        '
        Me.CheckBoxPadrao.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxPadrao.AutoSize = True
        Me.CheckBoxPadrao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.CheckBoxPadrao.Location = New System.Drawing.Point(23, 373)
        Me.CheckBoxPadrao.Name = "CheckBoxPadrao"
        Me.CheckBoxPadrao.Size = New System.Drawing.Size(167, 19)
        Me.CheckBoxPadrao.TabIndex = 43
        Me.CheckBoxPadrao.Text = "(F4) Gravar como Padrão"
        Me.CheckBoxPadrao.UseVisualStyleBackColor = True
        '
        'LabelPesoBruto
        '
        Me.LabelPesoBruto.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelPesoBruto.AutoSize = True
        Me.LabelPesoBruto.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPesoBruto.Location = New System.Drawing.Point(96, 132)
        Me.LabelPesoBruto.Name = "LabelPesoBruto"
        Me.LabelPesoBruto.Size = New System.Drawing.Size(70, 15)
        Me.LabelPesoBruto.TabIndex = 25
        Me.LabelPesoBruto.Text = "Peso Bruto"
        Me.LabelPesoBruto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPesoLiquido
        '
        Me.LabelPesoLiquido.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelPesoLiquido.AutoSize = True
        Me.LabelPesoLiquido.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPesoLiquido.Location = New System.Drawing.Point(176, 132)
        Me.LabelPesoLiquido.Name = "LabelPesoLiquido"
        Me.LabelPesoLiquido.Size = New System.Drawing.Size(80, 15)
        Me.LabelPesoLiquido.TabIndex = 27
        Me.LabelPesoLiquido.Text = "Peso Líquido"
        Me.LabelPesoLiquido.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxEspecie
        '
        Me.TextBoxEspecie.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TextBoxEspecie.Location = New System.Drawing.Point(270, 150)
        Me.TextBoxEspecie.MaxLength = 200
        Me.TextBoxEspecie.Name = "TextBoxEspecie"
        Me.TextBoxEspecie.Size = New System.Drawing.Size(108, 20)
        Me.TextBoxEspecie.TabIndex = 30
        '
        'LabelEspecie
        '
        Me.LabelEspecie.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelEspecie.AutoSize = True
        Me.LabelEspecie.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEspecie.Location = New System.Drawing.Point(267, 132)
        Me.LabelEspecie.Name = "LabelEspecie"
        Me.LabelEspecie.Size = New System.Drawing.Size(52, 15)
        Me.LabelEspecie.TabIndex = 29
        Me.LabelEspecie.Text = "Espécie"
        Me.LabelEspecie.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxMarca
        '
        Me.TextBoxMarca.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TextBoxMarca.Location = New System.Drawing.Point(394, 150)
        Me.TextBoxMarca.MaxLength = 200
        Me.TextBoxMarca.Name = "TextBoxMarca"
        Me.TextBoxMarca.Size = New System.Drawing.Size(118, 20)
        Me.TextBoxMarca.TabIndex = 32
        '
        'LabelMarca
        '
        Me.LabelMarca.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelMarca.AutoSize = True
        Me.LabelMarca.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMarca.Location = New System.Drawing.Point(391, 132)
        Me.LabelMarca.Name = "LabelMarca"
        Me.LabelMarca.Size = New System.Drawing.Size(43, 15)
        Me.LabelMarca.TabIndex = 31
        Me.LabelMarca.Text = "Marca"
        Me.LabelMarca.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxNumero
        '
        Me.TextBoxNumero.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxNumero.Location = New System.Drawing.Point(532, 150)
        Me.TextBoxNumero.MaxLength = 60
        Me.TextBoxNumero.Name = "TextBoxNumero"
        Me.TextBoxNumero.Size = New System.Drawing.Size(67, 20)
        Me.TextBoxNumero.TabIndex = 34
        '
        'LabelNumero
        '
        Me.LabelNumero.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelNumero.AutoSize = True
        Me.LabelNumero.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNumero.Location = New System.Drawing.Point(529, 132)
        Me.LabelNumero.Name = "LabelNumero"
        Me.LabelNumero.Size = New System.Drawing.Size(52, 15)
        Me.LabelNumero.TabIndex = 33
        Me.LabelNumero.Text = "Número"
        Me.LabelNumero.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RichTextBoxLacres
        '
        Me.RichTextBoxLacres.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxLacres.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxLacres.Location = New System.Drawing.Point(239, 193)
        Me.RichTextBoxLacres.Name = "RichTextBoxLacres"
        Me.RichTextBoxLacres.Size = New System.Drawing.Size(360, 59)
        Me.RichTextBoxLacres.TabIndex = 38
        Me.RichTextBoxLacres.Text = ""
        '
        'LabelLacres
        '
        Me.LabelLacres.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelLacres.AutoSize = True
        Me.LabelLacres.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLacres.Location = New System.Drawing.Point(236, 175)
        Me.LabelLacres.Name = "LabelLacres"
        Me.LabelLacres.Size = New System.Drawing.Size(47, 15)
        Me.LabelLacres.TabIndex = 37
        Me.LabelLacres.Text = "Lacres"
        Me.LabelLacres.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDadosAdicionais
        '
        Me.LabelDadosAdicionais.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelDadosAdicionais.AutoSize = True
        Me.LabelDadosAdicionais.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDadosAdicionais.Location = New System.Drawing.Point(15, 270)
        Me.LabelDadosAdicionais.Name = "LabelDadosAdicionais"
        Me.LabelDadosAdicionais.Size = New System.Drawing.Size(105, 15)
        Me.LabelDadosAdicionais.TabIndex = 40
        Me.LabelDadosAdicionais.Text = "Dados Adicionais"
        Me.LabelDadosAdicionais.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RichTextBoxDadosAdicionais
        '
        Me.RichTextBoxDadosAdicionais.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxDadosAdicionais.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxDadosAdicionais.Location = New System.Drawing.Point(18, 288)
        Me.RichTextBoxDadosAdicionais.Name = "RichTextBoxDadosAdicionais"
        Me.RichTextBoxDadosAdicionais.Size = New System.Drawing.Size(581, 59)
        Me.RichTextBoxDadosAdicionais.TabIndex = 41
        Me.RichTextBoxDadosAdicionais.Text = ""
        '
        'TextBoxIE
        '
        Me.TextBoxIE.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TextBoxIE.Location = New System.Drawing.Point(502, 61)
        Me.TextBoxIE.MaxLength = 14
        Me.TextBoxIE.Name = "TextBoxIE"
        Me.TextBoxIE.Size = New System.Drawing.Size(97, 20)
        Me.TextBoxIE.TabIndex = 12
        '
        'LabelOutrasDespesas
        '
        Me.LabelOutrasDespesas.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelOutrasDespesas.AutoSize = True
        Me.LabelOutrasDespesas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOutrasDespesas.Location = New System.Drawing.Point(15, 175)
        Me.LabelOutrasDespesas.Name = "LabelOutrasDespesas"
        Me.LabelOutrasDespesas.Size = New System.Drawing.Size(106, 15)
        Me.LabelOutrasDespesas.TabIndex = 35
        Me.LabelOutrasDespesas.Text = "Outras Despesas"
        Me.LabelOutrasDespesas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EditOutrasDespesas
        '
        Me.EditOutrasDespesas.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EditOutrasDespesas.Decimais = 3
        Me.EditOutrasDespesas.InputType = ZenreRa.TEdit._ITipo.iCurrency
        Me.EditOutrasDespesas.Location = New System.Drawing.Point(18, 193)
        Me.EditOutrasDespesas.MaxLength = 15
        Me.EditOutrasDespesas.Name = "EditOutrasDespesas"
        Me.EditOutrasDespesas.Negativo = False
        Me.EditOutrasDespesas.Size = New System.Drawing.Size(72, 20)
        Me.EditOutrasDespesas.TabIndex = 36
        Me.EditOutrasDespesas.Text = "0,000"
        Me.EditOutrasDespesas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditPesoLiquido
        '
        Me.EditPesoLiquido.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EditPesoLiquido.Decimais = 3
        Me.EditPesoLiquido.InputType = ZenreRa.TEdit._ITipo.iCurrency
        Me.EditPesoLiquido.Location = New System.Drawing.Point(179, 150)
        Me.EditPesoLiquido.MaxLength = 15
        Me.EditPesoLiquido.Name = "EditPesoLiquido"
        Me.EditPesoLiquido.Negativo = False
        Me.EditPesoLiquido.Size = New System.Drawing.Size(72, 20)
        Me.EditPesoLiquido.TabIndex = 28
        Me.EditPesoLiquido.Text = "0,000"
        Me.EditPesoLiquido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditPesoBruto
        '
        Me.EditPesoBruto.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.EditPesoBruto.Decimais = 3
        Me.EditPesoBruto.InputType = ZenreRa.TEdit._ITipo.iCurrency
        Me.EditPesoBruto.Location = New System.Drawing.Point(99, 150)
        Me.EditPesoBruto.MaxLength = 15
        Me.EditPesoBruto.Name = "EditPesoBruto"
        Me.EditPesoBruto.Negativo = False
        Me.EditPesoBruto.Size = New System.Drawing.Size(72, 20)
        Me.EditPesoBruto.TabIndex = 26
        Me.EditPesoBruto.Text = "0,000"
        Me.EditPesoBruto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditRNTRC
        '
        Me.EditRNTRC.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EditRNTRC.Decimais = 0
        Me.EditRNTRC.InputType = ZenreRa.TEdit._ITipo.iTexto
        Me.EditRNTRC.Location = New System.Drawing.Point(179, 107)
        Me.EditRNTRC.MaxLength = 200
        Me.EditRNTRC.Name = "EditRNTRC"
        Me.EditRNTRC.Negativo = False
        Me.EditRNTRC.Size = New System.Drawing.Size(134, 20)
        Me.EditRNTRC.TabIndex = 18
        Me.EditRNTRC.Text = "000"
        Me.EditRNTRC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditQtde
        '
        Me.EditQtde.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EditQtde.Decimais = 0
        Me.EditQtde.InputType = ZenreRa.TEdit._ITipo.iInteger
        Me.EditQtde.Location = New System.Drawing.Point(18, 150)
        Me.EditQtde.MaxLength = 15
        Me.EditQtde.Name = "EditQtde"
        Me.EditQtde.Negativo = False
        Me.EditQtde.Size = New System.Drawing.Size(72, 20)
        Me.EditQtde.TabIndex = 24
        Me.EditQtde.Text = "0"
        Me.EditQtde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditValorFrete
        '
        Me.EditValorFrete.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EditValorFrete.Decimais = 2
        Me.EditValorFrete.InputType = ZenreRa.TEdit._ITipo.iCurrency
        Me.EditValorFrete.Location = New System.Drawing.Point(482, 107)
        Me.EditValorFrete.MaxLength = 10
        Me.EditValorFrete.Name = "EditValorFrete"
        Me.EditValorFrete.Negativo = False
        Me.EditValorFrete.Size = New System.Drawing.Size(117, 20)
        Me.EditValorFrete.TabIndex = 22
        Me.EditValorFrete.Text = "0,00"
        Me.EditValorFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditCNPJCPF
        '
        Me.EditCNPJCPF.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EditCNPJCPF.Decimais = 0
        Me.EditCNPJCPF.InputType = ZenreRa.TEdit._ITipo.iTexto
        Me.EditCNPJCPF.Location = New System.Drawing.Point(502, 18)
        Me.EditCNPJCPF.MaxLength = 200
        Me.EditCNPJCPF.Name = "EditCNPJCPF"
        Me.EditCNPJCPF.Negativo = False
        Me.EditCNPJCPF.Size = New System.Drawing.Size(97, 20)
        Me.EditCNPJCPF.TabIndex = 4
        Me.EditCNPJCPF.Text = "0"
        Me.EditCNPJCPF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FormTransportadora
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 414)
        Me.Controls.Add(Me.EditOutrasDespesas)
        Me.Controls.Add(Me.LabelOutrasDespesas)
        Me.Controls.Add(Me.LabelDadosAdicionais)
        Me.Controls.Add(Me.RichTextBoxDadosAdicionais)
        Me.Controls.Add(Me.LabelLacres)
        Me.Controls.Add(Me.RichTextBoxLacres)
        Me.Controls.Add(Me.TextBoxNumero)
        Me.Controls.Add(Me.LabelNumero)
        Me.Controls.Add(Me.TextBoxMarca)
        Me.Controls.Add(Me.LabelMarca)
        Me.Controls.Add(Me.TextBoxEspecie)
        Me.Controls.Add(Me.LabelEspecie)
        Me.Controls.Add(Me.EditPesoLiquido)
        Me.Controls.Add(Me.LabelPesoLiquido)
        Me.Controls.Add(Me.EditPesoBruto)
        Me.Controls.Add(Me.LabelPesoBruto)
        Me.Controls.Add(Me.CheckBoxPadrao)
        Me.Controls.Add(Me.LinkLabelTransportadorPadrao)
        Me.Controls.Add(Me.ComboBoxModalidadeFrete)
        Me.Controls.Add(Me.LabelModalidadeFrete)
        Me.Controls.Add(Me.ComboBoxUFVeiculo)
        Me.Controls.Add(Me.LabelRNTRC)
        Me.Controls.Add(Me.EditRNTRC)
        Me.Controls.Add(Me.LabelUFVeiculo)
        Me.Controls.Add(Me.ComboBoxUF)
        Me.Controls.Add(Me.LabelIE)
        Me.Controls.Add(Me.TextBoxIE)
        Me.Controls.Add(Me.LabelUF)
        Me.Controls.Add(Me.lblMiddleLineTop)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.EditQtde)
        Me.Controls.Add(Me.LabelQtde)
        Me.Controls.Add(Me.EditValorFrete)
        Me.Controls.Add(Me.LabelValorFrete)
        Me.Controls.Add(Me.EditCNPJCPF)
        Me.Controls.Add(Me.LabelCNPJCPF)
        Me.Controls.Add(Me.TextBoxNomeRzSocial)
        Me.Controls.Add(Me.TextBoxPlacaVeiculo)
        Me.Controls.Add(Me.LabelPlacaVeiculo)
        Me.Controls.Add(Me.TextBoxMunicipio)
        Me.Controls.Add(Me.TextBoxEndereco)
        Me.Controls.Add(Me.LabelMunicipio)
        Me.Controls.Add(Me.LabelEndereco)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormTransportadora"
        Me.Text = "FormTransportadora"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents EditCNPJCPF As ZenreRa.TEdit
    Friend WithEvents LabelCNPJCPF As System.Windows.Forms.Label
    Friend WithEvents TextBoxNomeRzSocial As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPlacaVeiculo As System.Windows.Forms.TextBox
    Friend WithEvents LabelPlacaVeiculo As System.Windows.Forms.Label
    Friend WithEvents TextBoxMunicipio As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxEndereco As System.Windows.Forms.TextBox
    Friend WithEvents LabelMunicipio As System.Windows.Forms.Label
    Friend WithEvents LabelEndereco As System.Windows.Forms.Label
    Friend WithEvents EditValorFrete As ZenreRa.TEdit
    Friend WithEvents LabelValorFrete As System.Windows.Forms.Label
    Friend WithEvents EditQtde As ZenreRa.TEdit
    Friend WithEvents LabelQtde As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineTop As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelUF As System.Windows.Forms.Label
    Friend WithEvents TextBoxIE As System.Windows.Forms.TextBox
    Friend WithEvents LabelIE As System.Windows.Forms.Label
    Friend WithEvents ComboBoxUF As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUFVeiculo As System.Windows.Forms.ComboBox
    Friend WithEvents LabelRNTRC As System.Windows.Forms.Label
    Friend WithEvents EditRNTRC As ZenreRa.TEdit
    Friend WithEvents LabelUFVeiculo As System.Windows.Forms.Label
    Friend WithEvents ComboBoxModalidadeFrete As System.Windows.Forms.ComboBox
    Friend WithEvents LabelModalidadeFrete As System.Windows.Forms.Label
    Friend WithEvents LinkLabelTransportadorPadrao As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckBoxPadrao As System.Windows.Forms.CheckBox
    Friend WithEvents EditPesoBruto As ZenreRa.TEdit
    Friend WithEvents LabelPesoBruto As System.Windows.Forms.Label
    Friend WithEvents EditPesoLiquido As ZenreRa.TEdit
    Friend WithEvents LabelPesoLiquido As System.Windows.Forms.Label
    Friend WithEvents TextBoxEspecie As System.Windows.Forms.TextBox
    Friend WithEvents LabelEspecie As System.Windows.Forms.Label
    Friend WithEvents TextBoxMarca As System.Windows.Forms.TextBox
    Friend WithEvents LabelMarca As System.Windows.Forms.Label
    Friend WithEvents TextBoxNumero As System.Windows.Forms.TextBox
    Friend WithEvents LabelNumero As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxLacres As System.Windows.Forms.RichTextBox
    Friend WithEvents LabelLacres As System.Windows.Forms.Label
    Friend WithEvents LabelDadosAdicionais As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxDadosAdicionais As System.Windows.Forms.RichTextBox
    Friend WithEvents EditOutrasDespesas As ZenreRa.TEdit
    Friend WithEvents LabelOutrasDespesas As System.Windows.Forms.Label
End Class
