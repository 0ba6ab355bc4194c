<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRelTermo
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRelTermo))
        Me.txt_Farmaceutico = New System.Windows.Forms.TextBox()
        Me.lblFarmaceutico = New System.Windows.Forms.Label()
        Me.txt_Farmacia = New System.Windows.Forms.TextBox()
        Me.lblFarmacia = New System.Windows.Forms.Label()
        Me.txt_Empresa = New System.Windows.Forms.TextBox()
        Me.lblEmpresa = New System.Windows.Forms.Label()
        Me.txt_Telefone = New System.Windows.Forms.TextBox()
        Me.cb_UF = New System.Windows.Forms.ComboBox()
        Me.txt_NumEnd = New System.Windows.Forms.TextBox()
        Me.lblNumEnd = New System.Windows.Forms.Label()
        Me.lblTelefone = New System.Windows.Forms.Label()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.txt_Municipio = New System.Windows.Forms.TextBox()
        Me.lblCidade = New System.Windows.Forms.Label()
        Me.txt_Bairro = New System.Windows.Forms.TextBox()
        Me.txt_Endereco = New System.Windows.Forms.TextBox()
        Me.lblBairro = New System.Windows.Forms.Label()
        Me.lblEndereco = New System.Windows.Forms.Label()
        Me.txt_CPF = New System.Windows.Forms.TextBox()
        Me.txt_Registro = New System.Windows.Forms.TextBox()
        Me.lblRegistroCrm = New System.Windows.Forms.Label()
        Me.lblCpf = New System.Windows.Forms.Label()
        Me.txt_NroLicenca = New System.Windows.Forms.TextBox()
        Me.lblNroLicenca = New System.Windows.Forms.Label()
        Me.txt_Fax = New System.Windows.Forms.TextBox()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.txt_Data = New System.Windows.Forms.MaskedTextBox()
        Me.txt_QtdFolhas = New System.Windows.Forms.TextBox()
        Me.lblData = New System.Windows.Forms.Label()
        Me.lblQtdFolhas = New System.Windows.Forms.Label()
        Me.txt_Numero = New System.Windows.Forms.TextBox()
        Me.lblNumero = New System.Windows.Forms.Label()
        Me.cb_Livro = New System.Windows.Forms.ComboBox()
        Me.lblLivro = New System.Windows.Forms.Label()
        Me.txt_CNPJ = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_InscEst = New System.Windows.Forms.TextBox()
        Me.lblInscEstadual = New System.Windows.Forms.Label()
        Me.cb_AntiMicrobiano = New System.Windows.Forms.CheckBox()
        Me.gPeríodo = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_Ano = New System.Windows.Forms.TextBox()
        Me.cb_Periodo = New System.Windows.Forms.ComboBox()
        Me.lblExercicio = New System.Windows.Forms.Label()
        Me.btnSair = New System.Windows.Forms.Button()
        Me.lblTermo = New System.Windows.Forms.Label()
        Me.gTipo = New System.Windows.Forms.GroupBox()
        Me.rb_Abertura = New System.Windows.Forms.RadioButton()
        Me.rb_Encerramento = New System.Windows.Forms.RadioButton()
        Me.btnImpressao = New System.Windows.Forms.Button()
        Me.lv1 = New System.Windows.Forms.Label()
        Me.lv2 = New System.Windows.Forms.Label()
        Me.lh1 = New System.Windows.Forms.Label()
        Me.lh2 = New System.Windows.Forms.Label()
        Me.lh3 = New System.Windows.Forms.Label()
        Me.gPeríodo.SuspendLayout()
        Me.gTipo.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_Farmaceutico
        '
        Me.txt_Farmaceutico.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Farmaceutico.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Farmaceutico.Location = New System.Drawing.Point(139, 84)
        Me.txt_Farmaceutico.MaxLength = 50
        Me.txt_Farmaceutico.Name = "txt_Farmaceutico"
        Me.txt_Farmaceutico.Size = New System.Drawing.Size(609, 22)
        Me.txt_Farmaceutico.TabIndex = 3
        '
        'lblFarmaceutico
        '
        Me.lblFarmaceutico.AutoSize = True
        Me.lblFarmaceutico.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarmaceutico.Location = New System.Drawing.Point(13, 86)
        Me.lblFarmaceutico.Name = "lblFarmaceutico"
        Me.lblFarmaceutico.Size = New System.Drawing.Size(95, 16)
        Me.lblFarmaceutico.TabIndex = 4
        Me.lblFarmaceutico.Text = "Farmacêutico"
        '
        'txt_Farmacia
        '
        Me.txt_Farmacia.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Farmacia.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Farmacia.Location = New System.Drawing.Point(139, 54)
        Me.txt_Farmacia.Name = "txt_Farmacia"
        Me.txt_Farmacia.Size = New System.Drawing.Size(609, 22)
        Me.txt_Farmacia.TabIndex = 2
        '
        'lblFarmacia
        '
        Me.lblFarmacia.AutoSize = True
        Me.lblFarmacia.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarmacia.Location = New System.Drawing.Point(40, 56)
        Me.lblFarmacia.Name = "lblFarmacia"
        Me.lblFarmacia.Size = New System.Drawing.Size(68, 16)
        Me.lblFarmacia.TabIndex = 2
        Me.lblFarmacia.Text = "Farmácia"
        '
        'txt_Empresa
        '
        Me.txt_Empresa.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Empresa.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Empresa.Location = New System.Drawing.Point(138, 24)
        Me.txt_Empresa.Name = "txt_Empresa"
        Me.txt_Empresa.Size = New System.Drawing.Size(610, 22)
        Me.txt_Empresa.TabIndex = 1
        '
        'lblEmpresa
        '
        Me.lblEmpresa.AutoSize = True
        Me.lblEmpresa.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa.Location = New System.Drawing.Point(41, 26)
        Me.lblEmpresa.Name = "lblEmpresa"
        Me.lblEmpresa.Size = New System.Drawing.Size(63, 16)
        Me.lblEmpresa.TabIndex = 0
        Me.lblEmpresa.Text = "Empresa"
        '
        'txt_Telefone
        '
        Me.txt_Telefone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Telefone.Location = New System.Drawing.Point(568, 206)
        Me.txt_Telefone.Name = "txt_Telefone"
        Me.txt_Telefone.Size = New System.Drawing.Size(210, 22)
        Me.txt_Telefone.TabIndex = 11
        '
        'cb_UF
        '
        Me.cb_UF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_UF.FormattingEnabled = True
        Me.cb_UF.ItemHeight = 16
        Me.cb_UF.Location = New System.Drawing.Point(140, 204)
        Me.cb_UF.Name = "cb_UF"
        Me.cb_UF.Size = New System.Drawing.Size(215, 24)
        Me.cb_UF.TabIndex = 10
        '
        'txt_NumEnd
        '
        Me.txt_NumEnd.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NumEnd.Location = New System.Drawing.Point(568, 144)
        Me.txt_NumEnd.Name = "txt_NumEnd"
        Me.txt_NumEnd.Size = New System.Drawing.Size(125, 22)
        Me.txt_NumEnd.TabIndex = 7
        '
        'lblNumEnd
        '
        Me.lblNumEnd.AutoSize = True
        Me.lblNumEnd.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumEnd.Location = New System.Drawing.Point(535, 146)
        Me.lblNumEnd.Name = "lblNumEnd"
        Me.lblNumEnd.Size = New System.Drawing.Size(22, 16)
        Me.lblNumEnd.TabIndex = 34
        Me.lblNumEnd.Text = "Nº"
        '
        'lblTelefone
        '
        Me.lblTelefone.AutoSize = True
        Me.lblTelefone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTelefone.Location = New System.Drawing.Point(482, 206)
        Me.lblTelefone.Name = "lblTelefone"
        Me.lblTelefone.Size = New System.Drawing.Size(63, 16)
        Me.lblTelefone.TabIndex = 33
        Me.lblTelefone.Text = "Telefone"
        '
        'lblEstado
        '
        Me.lblEstado.AutoSize = True
        Me.lblEstado.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstado.Location = New System.Drawing.Point(60, 206)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(50, 16)
        Me.lblEstado.TabIndex = 32
        Me.lblEstado.Text = "Estado"
        '
        'txt_Municipio
        '
        Me.txt_Municipio.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Municipio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Municipio.Location = New System.Drawing.Point(568, 174)
        Me.txt_Municipio.Name = "txt_Municipio"
        Me.txt_Municipio.Size = New System.Drawing.Size(210, 22)
        Me.txt_Municipio.TabIndex = 9
        '
        'lblCidade
        '
        Me.lblCidade.AutoSize = True
        Me.lblCidade.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCidade.Location = New System.Drawing.Point(492, 176)
        Me.lblCidade.Name = "lblCidade"
        Me.lblCidade.Size = New System.Drawing.Size(53, 16)
        Me.lblCidade.TabIndex = 31
        Me.lblCidade.Text = "Cidade"
        '
        'txt_Bairro
        '
        Me.txt_Bairro.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Bairro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Bairro.Location = New System.Drawing.Point(139, 174)
        Me.txt_Bairro.Name = "txt_Bairro"
        Me.txt_Bairro.Size = New System.Drawing.Size(216, 22)
        Me.txt_Bairro.TabIndex = 8
        '
        'txt_Endereco
        '
        Me.txt_Endereco.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Endereco.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Endereco.Location = New System.Drawing.Point(138, 144)
        Me.txt_Endereco.Name = "txt_Endereco"
        Me.txt_Endereco.Size = New System.Drawing.Size(365, 22)
        Me.txt_Endereco.TabIndex = 6
        '
        'lblBairro
        '
        Me.lblBairro.AutoSize = True
        Me.lblBairro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBairro.Location = New System.Drawing.Point(67, 176)
        Me.lblBairro.Name = "lblBairro"
        Me.lblBairro.Size = New System.Drawing.Size(47, 16)
        Me.lblBairro.TabIndex = 29
        Me.lblBairro.Text = "Bairro"
        '
        'lblEndereco
        '
        Me.lblEndereco.AutoSize = True
        Me.lblEndereco.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndereco.Location = New System.Drawing.Point(40, 146)
        Me.lblEndereco.Name = "lblEndereco"
        Me.lblEndereco.Size = New System.Drawing.Size(68, 16)
        Me.lblEndereco.TabIndex = 28
        Me.lblEndereco.Text = "Endereço"
        '
        'txt_CPF
        '
        Me.txt_CPF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CPF.Location = New System.Drawing.Point(568, 113)
        Me.txt_CPF.Name = "txt_CPF"
        Me.txt_CPF.Size = New System.Drawing.Size(210, 22)
        Me.txt_CPF.TabIndex = 5
        '
        'txt_Registro
        '
        Me.txt_Registro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Registro.Location = New System.Drawing.Point(139, 114)
        Me.txt_Registro.Name = "txt_Registro"
        Me.txt_Registro.Size = New System.Drawing.Size(213, 22)
        Me.txt_Registro.TabIndex = 4
        '
        'lblRegistroCrm
        '
        Me.lblRegistroCrm.AutoSize = True
        Me.lblRegistroCrm.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistroCrm.Location = New System.Drawing.Point(18, 116)
        Me.lblRegistroCrm.Name = "lblRegistroCrm"
        Me.lblRegistroCrm.Size = New System.Drawing.Size(90, 16)
        Me.lblRegistroCrm.TabIndex = 24
        Me.lblRegistroCrm.Text = "Registro CRF"
        '
        'lblCpf
        '
        Me.lblCpf.AutoSize = True
        Me.lblCpf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCpf.Location = New System.Drawing.Point(511, 115)
        Me.lblCpf.Name = "lblCpf"
        Me.lblCpf.Size = New System.Drawing.Size(34, 16)
        Me.lblCpf.TabIndex = 21
        Me.lblCpf.Text = "CPF"
        '
        'txt_NroLicenca
        '
        Me.txt_NroLicenca.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NroLicenca.Location = New System.Drawing.Point(140, 293)
        Me.txt_NroLicenca.Name = "txt_NroLicenca"
        Me.txt_NroLicenca.Size = New System.Drawing.Size(215, 22)
        Me.txt_NroLicenca.TabIndex = 16
        '
        'lblNroLicenca
        '
        Me.lblNroLicenca.AutoSize = True
        Me.lblNroLicenca.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNroLicenca.Location = New System.Drawing.Point(42, 296)
        Me.lblNroLicenca.Name = "lblNroLicenca"
        Me.lblNroLicenca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNroLicenca.Size = New System.Drawing.Size(76, 16)
        Me.lblNroLicenca.TabIndex = 62
        Me.lblNroLicenca.Text = "Nº Licença"
        '
        'txt_Fax
        '
        Me.txt_Fax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Fax.Location = New System.Drawing.Point(568, 236)
        Me.txt_Fax.Name = "txt_Fax"
        Me.txt_Fax.Size = New System.Drawing.Size(210, 22)
        Me.txt_Fax.TabIndex = 13
        '
        'lblFax
        '
        Me.lblFax.AutoSize = True
        Me.lblFax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFax.Location = New System.Drawing.Point(511, 236)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(32, 16)
        Me.lblFax.TabIndex = 60
        Me.lblFax.Text = "Fax"
        '
        'txt_Data
        '
        Me.txt_Data.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Data.Location = New System.Drawing.Point(140, 323)
        Me.txt_Data.Mask = "00/00/0000"
        Me.txt_Data.Name = "txt_Data"
        Me.txt_Data.Size = New System.Drawing.Size(93, 22)
        Me.txt_Data.TabIndex = 17
        Me.txt_Data.ValidatingType = GetType(Date)
        '
        'txt_QtdFolhas
        '
        Me.txt_QtdFolhas.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_QtdFolhas.Location = New System.Drawing.Point(568, 294)
        Me.txt_QtdFolhas.Name = "txt_QtdFolhas"
        Me.txt_QtdFolhas.Size = New System.Drawing.Size(72, 22)
        Me.txt_QtdFolhas.TabIndex = 18
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblData.Location = New System.Drawing.Point(74, 326)
        Me.lblData.Name = "lblData"
        Me.lblData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblData.Size = New System.Drawing.Size(37, 16)
        Me.lblData.TabIndex = 59
        Me.lblData.Text = "Data"
        '
        'lblQtdFolhas
        '
        Me.lblQtdFolhas.AutoSize = True
        Me.lblQtdFolhas.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQtdFolhas.Location = New System.Drawing.Point(455, 296)
        Me.lblQtdFolhas.Name = "lblQtdFolhas"
        Me.lblQtdFolhas.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQtdFolhas.Size = New System.Drawing.Size(88, 16)
        Me.lblQtdFolhas.TabIndex = 58
        Me.lblQtdFolhas.Text = "Qtde. Folhas"
        '
        'txt_Numero
        '
        Me.txt_Numero.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Numero.Location = New System.Drawing.Point(568, 322)
        Me.txt_Numero.Name = "txt_Numero"
        Me.txt_Numero.Size = New System.Drawing.Size(104, 22)
        Me.txt_Numero.TabIndex = 19
        '
        'lblNumero
        '
        Me.lblNumero.AutoSize = True
        Me.lblNumero.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumero.Location = New System.Drawing.Point(485, 324)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumero.Size = New System.Drawing.Size(58, 16)
        Me.lblNumero.TabIndex = 57
        Me.lblNumero.Text = "Número"
        '
        'cb_Livro
        '
        Me.cb_Livro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_Livro.FormattingEnabled = True
        Me.cb_Livro.ItemHeight = 16
        Me.cb_Livro.Location = New System.Drawing.Point(140, 234)
        Me.cb_Livro.Name = "cb_Livro"
        Me.cb_Livro.Size = New System.Drawing.Size(215, 24)
        Me.cb_Livro.TabIndex = 12
        '
        'lblLivro
        '
        Me.lblLivro.AutoSize = True
        Me.lblLivro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLivro.Location = New System.Drawing.Point(68, 236)
        Me.lblLivro.Name = "lblLivro"
        Me.lblLivro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLivro.Size = New System.Drawing.Size(40, 16)
        Me.lblLivro.TabIndex = 56
        Me.lblLivro.Text = "Livro"
        '
        'txt_CNPJ
        '
        Me.txt_CNPJ.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_CNPJ.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CNPJ.Location = New System.Drawing.Point(568, 264)
        Me.txt_CNPJ.Name = "txt_CNPJ"
        Me.txt_CNPJ.Size = New System.Drawing.Size(210, 22)
        Me.txt_CNPJ.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(503, 266)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(42, 16)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "CNPJ"
        '
        'txt_InscEst
        '
        Me.txt_InscEst.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_InscEst.Location = New System.Drawing.Point(140, 264)
        Me.txt_InscEst.Name = "txt_InscEst"
        Me.txt_InscEst.Size = New System.Drawing.Size(215, 22)
        Me.txt_InscEst.TabIndex = 14
        '
        'lblInscEstadual
        '
        Me.lblInscEstadual.AutoSize = True
        Me.lblInscEstadual.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInscEstadual.Location = New System.Drawing.Point(11, 266)
        Me.lblInscEstadual.Name = "lblInscEstadual"
        Me.lblInscEstadual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInscEstadual.Size = New System.Drawing.Size(123, 16)
        Me.lblInscEstadual.TabIndex = 54
        Me.lblInscEstadual.Text = "Inscrição Estadual"
        '
        'cb_AntiMicrobiano
        '
        Me.cb_AntiMicrobiano.AutoSize = True
        Me.cb_AntiMicrobiano.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_AntiMicrobiano.Location = New System.Drawing.Point(309, 453)
        Me.cb_AntiMicrobiano.Name = "cb_AntiMicrobiano"
        Me.cb_AntiMicrobiano.Size = New System.Drawing.Size(123, 20)
        Me.cb_AntiMicrobiano.TabIndex = 23
        Me.cb_AntiMicrobiano.Text = "AntiMicrobiano"
        Me.cb_AntiMicrobiano.UseVisualStyleBackColor = True
        '
        'gPeríodo
        '
        Me.gPeríodo.Controls.Add(Me.Label2)
        Me.gPeríodo.Controls.Add(Me.txt_Ano)
        Me.gPeríodo.Controls.Add(Me.cb_Periodo)
        Me.gPeríodo.Controls.Add(Me.lblExercicio)
        Me.gPeríodo.Enabled = False
        Me.gPeríodo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gPeríodo.Location = New System.Drawing.Point(454, 357)
        Me.gPeríodo.Name = "gPeríodo"
        Me.gPeríodo.Size = New System.Drawing.Size(319, 92)
        Me.gPeríodo.TabIndex = 68
        Me.gPeríodo.TabStop = False
        Me.gPeríodo.Text = "Período"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 16)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Trimestre"
        '
        'txt_Ano
        '
        Me.txt_Ano.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Ano.Location = New System.Drawing.Point(114, 60)
        Me.txt_Ano.MaxLength = 4
        Me.txt_Ano.Name = "txt_Ano"
        Me.txt_Ano.Size = New System.Drawing.Size(79, 22)
        Me.txt_Ano.TabIndex = 22
        '
        'cb_Periodo
        '
        Me.cb_Periodo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cb_Periodo.FormattingEnabled = True
        Me.cb_Periodo.ItemHeight = 16
        Me.cb_Periodo.Items.AddRange(New Object() {"Primeiro", "Segundo", "Terceiro", "Quarto", "Anual"})
        Me.cb_Periodo.Location = New System.Drawing.Point(114, 22)
        Me.cb_Periodo.Name = "cb_Periodo"
        Me.cb_Periodo.Size = New System.Drawing.Size(188, 24)
        Me.cb_Periodo.TabIndex = 21
        '
        'lblExercicio
        '
        Me.lblExercicio.AutoSize = True
        Me.lblExercicio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExercicio.Location = New System.Drawing.Point(22, 63)
        Me.lblExercicio.Name = "lblExercicio"
        Me.lblExercicio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExercicio.Size = New System.Drawing.Size(67, 16)
        Me.lblExercicio.TabIndex = 42
        Me.lblExercicio.Text = "Exercício"
        '
        'btnSair
        '
        Me.btnSair.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSair.Image = CType(resources.GetObject("btnSair.Image"), System.Drawing.Image)
        Me.btnSair.Location = New System.Drawing.Point(285, 502)
        Me.btnSair.Name = "btnSair"
        Me.btnSair.Size = New System.Drawing.Size(94, 40)
        Me.btnSair.TabIndex = 24
        Me.btnSair.Text = "F9"
        Me.btnSair.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSair.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSair.UseVisualStyleBackColor = True
        '
        'lblTermo
        '
        Me.lblTermo.AutoSize = True
        Me.lblTermo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTermo.Location = New System.Drawing.Point(135, 357)
        Me.lblTermo.Name = "lblTermo"
        Me.lblTermo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTermo.Size = New System.Drawing.Size(48, 16)
        Me.lblTermo.TabIndex = 67
        Me.lblTermo.Text = "Termo"
        '
        'gTipo
        '
        Me.gTipo.Controls.Add(Me.rb_Abertura)
        Me.gTipo.Controls.Add(Me.rb_Encerramento)
        Me.gTipo.Location = New System.Drawing.Point(138, 373)
        Me.gTipo.Name = "gTipo"
        Me.gTipo.Size = New System.Drawing.Size(132, 66)
        Me.gTipo.TabIndex = 20
        Me.gTipo.TabStop = False
        '
        'rb_Abertura
        '
        Me.rb_Abertura.AutoSize = True
        Me.rb_Abertura.Checked = True
        Me.rb_Abertura.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Abertura.Location = New System.Drawing.Point(12, 13)
        Me.rb_Abertura.Name = "rb_Abertura"
        Me.rb_Abertura.Size = New System.Drawing.Size(81, 20)
        Me.rb_Abertura.TabIndex = 18
        Me.rb_Abertura.TabStop = True
        Me.rb_Abertura.Text = "Abertura"
        Me.rb_Abertura.UseVisualStyleBackColor = True
        '
        'rb_Encerramento
        '
        Me.rb_Encerramento.AutoSize = True
        Me.rb_Encerramento.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_Encerramento.Location = New System.Drawing.Point(12, 39)
        Me.rb_Encerramento.Name = "rb_Encerramento"
        Me.rb_Encerramento.Size = New System.Drawing.Size(115, 20)
        Me.rb_Encerramento.TabIndex = 19
        Me.rb_Encerramento.Text = "Encerramento"
        Me.rb_Encerramento.UseVisualStyleBackColor = True
        '
        'btnImpressao
        '
        Me.btnImpressao.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImpressao.Image = CType(resources.GetObject("btnImpressao.Image"), System.Drawing.Image)
        Me.btnImpressao.Location = New System.Drawing.Point(404, 502)
        Me.btnImpressao.Name = "btnImpressao"
        Me.btnImpressao.Size = New System.Drawing.Size(87, 40)
        Me.btnImpressao.TabIndex = 25
        Me.btnImpressao.Text = "F7"
        Me.btnImpressao.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImpressao.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnImpressao.UseVisualStyleBackColor = True
        '
        'lv1
        '
        Me.lv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv1.Location = New System.Drawing.Point(4, 9)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(2, 550)
        Me.lv1.TabIndex = 70
        '
        'lv2
        '
        Me.lv2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv2.Location = New System.Drawing.Point(807, 9)
        Me.lv2.Name = "lv2"
        Me.lv2.Size = New System.Drawing.Size(2, 550)
        Me.lv2.TabIndex = 71
        '
        'lh1
        '
        Me.lh1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh1.Location = New System.Drawing.Point(4, 9)
        Me.lh1.Name = "lh1"
        Me.lh1.Size = New System.Drawing.Size(803, 2)
        Me.lh1.TabIndex = 72
        '
        'lh2
        '
        Me.lh2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh2.Location = New System.Drawing.Point(4, 556)
        Me.lh2.Name = "lh2"
        Me.lh2.Size = New System.Drawing.Size(805, 2)
        Me.lh2.TabIndex = 73
        '
        'lh3
        '
        Me.lh3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh3.Location = New System.Drawing.Point(4, 489)
        Me.lh3.Name = "lh3"
        Me.lh3.Size = New System.Drawing.Size(805, 2)
        Me.lh3.TabIndex = 74
        '
        'FormRelTermo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(816, 567)
        Me.Controls.Add(Me.lh3)
        Me.Controls.Add(Me.lh2)
        Me.Controls.Add(Me.lh1)
        Me.Controls.Add(Me.lv2)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.cb_AntiMicrobiano)
        Me.Controls.Add(Me.gPeríodo)
        Me.Controls.Add(Me.btnSair)
        Me.Controls.Add(Me.lblTermo)
        Me.Controls.Add(Me.gTipo)
        Me.Controls.Add(Me.btnImpressao)
        Me.Controls.Add(Me.txt_NroLicenca)
        Me.Controls.Add(Me.lblNroLicenca)
        Me.Controls.Add(Me.txt_Fax)
        Me.Controls.Add(Me.lblFax)
        Me.Controls.Add(Me.txt_Data)
        Me.Controls.Add(Me.lblNumero)
        Me.Controls.Add(Me.txt_QtdFolhas)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.lblQtdFolhas)
        Me.Controls.Add(Me.txt_Numero)
        Me.Controls.Add(Me.cb_Livro)
        Me.Controls.Add(Me.lblLivro)
        Me.Controls.Add(Me.txt_CNPJ)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_Telefone)
        Me.Controls.Add(Me.lblInscEstadual)
        Me.Controls.Add(Me.txt_InscEst)
        Me.Controls.Add(Me.cb_UF)
        Me.Controls.Add(Me.txt_NumEnd)
        Me.Controls.Add(Me.lblNumEnd)
        Me.Controls.Add(Me.lblTelefone)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.txt_Municipio)
        Me.Controls.Add(Me.lblCidade)
        Me.Controls.Add(Me.txt_Bairro)
        Me.Controls.Add(Me.txt_Endereco)
        Me.Controls.Add(Me.lblBairro)
        Me.Controls.Add(Me.lblEndereco)
        Me.Controls.Add(Me.txt_CPF)
        Me.Controls.Add(Me.txt_Registro)
        Me.Controls.Add(Me.lblRegistroCrm)
        Me.Controls.Add(Me.lblCpf)
        Me.Controls.Add(Me.lblEmpresa)
        Me.Controls.Add(Me.txt_Empresa)
        Me.Controls.Add(Me.lblFarmacia)
        Me.Controls.Add(Me.txt_Farmacia)
        Me.Controls.Add(Me.lblFarmaceutico)
        Me.Controls.Add(Me.txt_Farmaceutico)
        Me.KeyPreview = True
        Me.Name = "FormRelTermo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formulário"
        Me.gPeríodo.ResumeLayout(False)
        Me.gPeríodo.PerformLayout()
        Me.gTipo.ResumeLayout(False)
        Me.gTipo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_Empresa As TextBox
    Friend WithEvents lblEmpresa As Label
    Friend WithEvents txt_Farmaceutico As TextBox
    Friend WithEvents lblFarmaceutico As Label
    Friend WithEvents txt_Farmacia As TextBox
    Friend WithEvents lblFarmacia As Label
    Friend WithEvents txt_Telefone As TextBox
    Private WithEvents cb_UF As ComboBox
    Friend WithEvents txt_NumEnd As TextBox
    Friend WithEvents lblNumEnd As Label
    Friend WithEvents lblTelefone As Label
    Friend WithEvents lblEstado As Label
    Friend WithEvents txt_Municipio As TextBox
    Friend WithEvents lblCidade As Label
    Friend WithEvents txt_Bairro As TextBox
    Friend WithEvents txt_Endereco As TextBox
    Friend WithEvents lblBairro As Label
    Friend WithEvents lblEndereco As Label
    Friend WithEvents txt_CPF As TextBox
    Friend WithEvents txt_Registro As TextBox
    Friend WithEvents lblRegistroCrm As Label
    Friend WithEvents lblCpf As Label
    Friend WithEvents txt_NroLicenca As TextBox
    Friend WithEvents lblNroLicenca As Label
    Friend WithEvents txt_Fax As TextBox
    Friend WithEvents lblFax As Label
    Friend WithEvents txt_Data As MaskedTextBox
    Friend WithEvents txt_QtdFolhas As TextBox
    Friend WithEvents lblData As Label
    Friend WithEvents lblQtdFolhas As Label
    Friend WithEvents txt_Numero As TextBox
    Friend WithEvents lblNumero As Label
    Private WithEvents cb_Livro As ComboBox
    Friend WithEvents lblLivro As Label
    Friend WithEvents txt_CNPJ As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txt_InscEst As TextBox
    Friend WithEvents lblInscEstadual As Label
    Friend WithEvents cb_AntiMicrobiano As CheckBox
    Friend WithEvents gPeríodo As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txt_Ano As TextBox
    Private WithEvents cb_Periodo As ComboBox
    Friend WithEvents lblExercicio As Label
    Friend WithEvents btnSair As Button
    Friend WithEvents lblTermo As Label
    Private WithEvents gTipo As GroupBox
    Private WithEvents rb_Abertura As RadioButton
    Private WithEvents rb_Encerramento As RadioButton
    Friend WithEvents btnImpressao As Button
    Public WithEvents lv1 As Label
    Public WithEvents lv2 As Label
    Public WithEvents lh1 As Label
    Public WithEvents lh2 As Label
    Public WithEvents lh3 As Label
End Class
