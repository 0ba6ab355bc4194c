<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigMenu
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigMenu))
        Me.marcaLabel = New System.Windows.Forms.Label()
        Me.modeloLabel = New System.Windows.Forms.Label()
        Me.dataisntsbLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.marcaTextBox = New System.Windows.Forms.TextBox()
        Me.modeloTextBox = New System.Windows.Forms.TextBox()
        Me.dataisntsbTextBox = New System.Windows.Forms.TextBox()
        Me.NSequencialTextBox = New System.Windows.Forms.TextBox()
        Me.NumeroUsuariotextBox = New System.Windows.Forms.TextBox()
        Me.TipoTextBox = New System.Windows.Forms.TextBox()
        Me.versaosbTextBox = New System.Windows.Forms.TextBox()
        Me.horaisntTextBox = New System.Windows.Forms.TextBox()
        Me.verdllabTextBox = New System.Windows.Forms.TextBox()
        Me.idfabricanteTextBox = New System.Windows.Forms.TextBox()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SerieLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.cnpjTextBox = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.EstadualTextBox = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.MunicipalTextBox = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.VersaoPafTextBox = New System.Windows.Forms.TextBox()
        Me.nomepafTextBox = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.MD5TextBox = New System.Windows.Forms.TextBox()
        Me.CodigoNacionalTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxNrCredenciamento = New System.Windows.Forms.TextBox()
        Me.LabelNrCredenciamento = New System.Windows.Forms.Label()
        Me.TextBoxUrlSefaz = New System.Windows.Forms.TextBox()
        Me.LabelUrlSefaz = New System.Windows.Forms.Label()
        Me.TextBoxArqCertificado = New System.Windows.Forms.TextBox()
        Me.LabelArqCertificado = New System.Windows.Forms.Label()
        Me.TextBoxSenhaCertificado = New System.Windows.Forms.TextBox()
        Me.LabelSenhaCertificado = New System.Windows.Forms.Label()
        Me.LabelTipoCertificado = New System.Windows.Forms.Label()
        Me.RadioButtonTpCertA1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTpCertA3 = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'marcaLabel
        '
        Me.marcaLabel.AutoSize = True
        Me.marcaLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.marcaLabel.Location = New System.Drawing.Point(20, 134)
        Me.marcaLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.marcaLabel.Name = "marcaLabel"
        Me.marcaLabel.Size = New System.Drawing.Size(55, 19)
        Me.marcaLabel.TabIndex = 10
        Me.marcaLabel.Text = "Marca"
        '
        'modeloLabel
        '
        Me.modeloLabel.AutoSize = True
        Me.modeloLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.modeloLabel.Location = New System.Drawing.Point(395, 134)
        Me.modeloLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.modeloLabel.Name = "modeloLabel"
        Me.modeloLabel.Size = New System.Drawing.Size(65, 19)
        Me.modeloLabel.TabIndex = 12
        Me.modeloLabel.Text = "Modelo"
        '
        'dataisntsbLabel
        '
        Me.dataisntsbLabel.AutoSize = True
        Me.dataisntsbLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataisntsbLabel.Location = New System.Drawing.Point(20, 274)
        Me.dataisntsbLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.dataisntsbLabel.Name = "dataisntsbLabel"
        Me.dataisntsbLabel.Size = New System.Drawing.Size(107, 19)
        Me.dataisntsbLabel.TabIndex = 26
        Me.dataisntsbLabel.Text = "Data Inst. SB"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 311)
        Me.Label5.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 19)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "N°Sequencial"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(395, 311)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 19)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Número Usuário"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(20, 101)
        Me.Label10.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 19)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Tipo"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(395, 238)
        Me.Label11.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 19)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "Versão SB"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(395, 274)
        Me.Label12.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(109, 19)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Hora Inst. SB"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(395, 169)
        Me.Label13.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(105, 19)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Ver.DLL FAB"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(20, 169)
        Me.Label16.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(116, 19)
        Me.Label16.TabIndex = 14
        Me.Label16.Text = "Id. Fabricante "
        '
        'marcaTextBox
        '
        Me.marcaTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.marcaTextBox.Location = New System.Drawing.Point(184, 131)
        Me.marcaTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.marcaTextBox.Name = "marcaTextBox"
        Me.marcaTextBox.Size = New System.Drawing.Size(188, 26)
        Me.marcaTextBox.TabIndex = 11
        '
        'modeloTextBox
        '
        Me.modeloTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.modeloTextBox.Location = New System.Drawing.Point(565, 131)
        Me.modeloTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.modeloTextBox.Name = "modeloTextBox"
        Me.modeloTextBox.Size = New System.Drawing.Size(199, 26)
        Me.modeloTextBox.TabIndex = 13
        '
        'dataisntsbTextBox
        '
        Me.dataisntsbTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataisntsbTextBox.Location = New System.Drawing.Point(184, 271)
        Me.dataisntsbTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.dataisntsbTextBox.Name = "dataisntsbTextBox"
        Me.dataisntsbTextBox.Size = New System.Drawing.Size(188, 26)
        Me.dataisntsbTextBox.TabIndex = 27
        '
        'NSequencialTextBox
        '
        Me.NSequencialTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NSequencialTextBox.Location = New System.Drawing.Point(184, 308)
        Me.NSequencialTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.NSequencialTextBox.Name = "NSequencialTextBox"
        Me.NSequencialTextBox.Size = New System.Drawing.Size(188, 26)
        Me.NSequencialTextBox.TabIndex = 31
        '
        'NumeroUsuariotextBox
        '
        Me.NumeroUsuariotextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumeroUsuariotextBox.Location = New System.Drawing.Point(565, 308)
        Me.NumeroUsuariotextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.NumeroUsuariotextBox.Name = "NumeroUsuariotextBox"
        Me.NumeroUsuariotextBox.Size = New System.Drawing.Size(199, 26)
        Me.NumeroUsuariotextBox.TabIndex = 33
        '
        'TipoTextBox
        '
        Me.TipoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TipoTextBox.Location = New System.Drawing.Point(184, 98)
        Me.TipoTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.TipoTextBox.Name = "TipoTextBox"
        Me.TipoTextBox.Size = New System.Drawing.Size(188, 26)
        Me.TipoTextBox.TabIndex = 7
        '
        'versaosbTextBox
        '
        Me.versaosbTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.versaosbTextBox.Location = New System.Drawing.Point(565, 235)
        Me.versaosbTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.versaosbTextBox.Name = "versaosbTextBox"
        Me.versaosbTextBox.Size = New System.Drawing.Size(199, 26)
        Me.versaosbTextBox.TabIndex = 25
        '
        'horaisntTextBox
        '
        Me.horaisntTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.horaisntTextBox.Location = New System.Drawing.Point(565, 271)
        Me.horaisntTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.horaisntTextBox.Name = "horaisntTextBox"
        Me.horaisntTextBox.Size = New System.Drawing.Size(199, 26)
        Me.horaisntTextBox.TabIndex = 29
        '
        'verdllabTextBox
        '
        Me.verdllabTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.verdllabTextBox.Location = New System.Drawing.Point(565, 166)
        Me.verdllabTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.verdllabTextBox.Name = "verdllabTextBox"
        Me.verdllabTextBox.Size = New System.Drawing.Size(199, 26)
        Me.verdllabTextBox.TabIndex = 17
        '
        'idfabricanteTextBox
        '
        Me.idfabricanteTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.idfabricanteTextBox.Location = New System.Drawing.Point(184, 166)
        Me.idfabricanteTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.idfabricanteTextBox.Name = "idfabricanteTextBox"
        Me.idfabricanteTextBox.Size = New System.Drawing.Size(188, 26)
        Me.idfabricanteTextBox.TabIndex = 15
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(305, 490)
        Me.f12Button.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(90, 34)
        Me.f12Button.TabIndex = 47
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.Location = New System.Drawing.Point(401, 490)
        Me.f9Button.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(90, 34)
        Me.f9Button.TabIndex = 48
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(20, 20)
        Me.Label17.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(85, 19)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Série ECF"
        '
        'SerieLabel
        '
        Me.SerieLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SerieLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerieLabel.Location = New System.Drawing.Point(127, 15)
        Me.SerieLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.SerieLabel.Name = "SerieLabel"
        Me.SerieLabel.Size = New System.Drawing.Size(623, 27)
        Me.SerieLabel.TabIndex = 1
        Me.SerieLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 530)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(766, 3)
        Me.Label2.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 481)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(763, 3)
        Me.Label3.TabIndex = 50
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 6)
        Me.Label20.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(763, 3)
        Me.Label20.TabIndex = 46
        '
        'Label21
        '
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(8, 6)
        Me.Label21.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(3, 524)
        Me.Label21.TabIndex = 47
        '
        'Label22
        '
        Me.Label22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label22.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(774, 6)
        Me.Label22.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(3, 526)
        Me.Label22.TabIndex = 48
        '
        'Label23
        '
        Me.Label23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label23.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(8, 49)
        Me.Label23.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(766, 3)
        Me.Label23.TabIndex = 49
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(20, 67)
        Me.Label24.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 19)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "CNPJ"
        '
        'cnpjTextBox
        '
        Me.cnpjTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cnpjTextBox.Location = New System.Drawing.Point(184, 64)
        Me.cnpjTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.cnpjTextBox.Name = "cnpjTextBox"
        Me.cnpjTextBox.Size = New System.Drawing.Size(188, 26)
        Me.cnpjTextBox.TabIndex = 3
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(395, 67)
        Me.Label25.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(150, 19)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "Inscrição Estadual"
        '
        'EstadualTextBox
        '
        Me.EstadualTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EstadualTextBox.Location = New System.Drawing.Point(565, 64)
        Me.EstadualTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.EstadualTextBox.Name = "EstadualTextBox"
        Me.EstadualTextBox.Size = New System.Drawing.Size(199, 26)
        Me.EstadualTextBox.TabIndex = 5
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(395, 101)
        Me.Label26.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(156, 19)
        Me.Label26.TabIndex = 8
        Me.Label26.Text = "Inscrição Municipal"
        '
        'MunicipalTextBox
        '
        Me.MunicipalTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MunicipalTextBox.Location = New System.Drawing.Point(565, 98)
        Me.MunicipalTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MunicipalTextBox.Name = "MunicipalTextBox"
        Me.MunicipalTextBox.Size = New System.Drawing.Size(199, 26)
        Me.MunicipalTextBox.TabIndex = 9
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(20, 238)
        Me.Label27.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(113, 19)
        Me.Label27.TabIndex = 22
        Me.Label27.Text = "Nome do PAF"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(395, 204)
        Me.Label28.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(121, 19)
        Me.Label28.TabIndex = 20
        Me.Label28.Text = "Versão do PAF"
        '
        'VersaoPafTextBox
        '
        Me.VersaoPafTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoPafTextBox.Location = New System.Drawing.Point(565, 201)
        Me.VersaoPafTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.VersaoPafTextBox.Name = "VersaoPafTextBox"
        Me.VersaoPafTextBox.Size = New System.Drawing.Size(199, 26)
        Me.VersaoPafTextBox.TabIndex = 21
        '
        'nomepafTextBox
        '
        Me.nomepafTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nomepafTextBox.Location = New System.Drawing.Point(184, 235)
        Me.nomepafTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.nomepafTextBox.Name = "nomepafTextBox"
        Me.nomepafTextBox.Size = New System.Drawing.Size(188, 26)
        Me.nomepafTextBox.TabIndex = 23
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(20, 204)
        Me.Label29.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 19)
        Me.Label29.TabIndex = 18
        Me.Label29.Text = "Código Md5"
        '
        'MD5TextBox
        '
        Me.MD5TextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MD5TextBox.Location = New System.Drawing.Point(184, 201)
        Me.MD5TextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MD5TextBox.Name = "MD5TextBox"
        Me.MD5TextBox.Size = New System.Drawing.Size(188, 26)
        Me.MD5TextBox.TabIndex = 19
        '
        'CodigoNacionalTextBox
        '
        Me.CodigoNacionalTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodigoNacionalTextBox.Location = New System.Drawing.Point(184, 343)
        Me.CodigoNacionalTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.CodigoNacionalTextBox.Name = "CodigoNacionalTextBox"
        Me.CodigoNacionalTextBox.Size = New System.Drawing.Size(188, 26)
        Me.CodigoNacionalTextBox.TabIndex = 35
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 346)
        Me.Label4.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 19)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Código Nacional"
        '
        'TextBoxNrCredenciamento
        '
        Me.TextBoxNrCredenciamento.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNrCredenciamento.Location = New System.Drawing.Point(565, 343)
        Me.TextBoxNrCredenciamento.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.TextBoxNrCredenciamento.Name = "TextBoxNrCredenciamento"
        Me.TextBoxNrCredenciamento.Size = New System.Drawing.Size(199, 26)
        Me.TextBoxNrCredenciamento.TabIndex = 37
        '
        'LabelNrCredenciamento
        '
        Me.LabelNrCredenciamento.AutoSize = True
        Me.LabelNrCredenciamento.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNrCredenciamento.Location = New System.Drawing.Point(395, 346)
        Me.LabelNrCredenciamento.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LabelNrCredenciamento.Name = "LabelNrCredenciamento"
        Me.LabelNrCredenciamento.Size = New System.Drawing.Size(157, 19)
        Me.LabelNrCredenciamento.TabIndex = 36
        Me.LabelNrCredenciamento.Text = "Nr Credenciamento"
        '
        'TextBoxUrlSefaz
        '
        Me.TextBoxUrlSefaz.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxUrlSefaz.Location = New System.Drawing.Point(184, 379)
        Me.TextBoxUrlSefaz.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.TextBoxUrlSefaz.Name = "TextBoxUrlSefaz"
        Me.TextBoxUrlSefaz.Size = New System.Drawing.Size(580, 26)
        Me.TextBoxUrlSefaz.TabIndex = 39
        '
        'LabelUrlSefaz
        '
        Me.LabelUrlSefaz.AutoSize = True
        Me.LabelUrlSefaz.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUrlSefaz.Location = New System.Drawing.Point(20, 382)
        Me.LabelUrlSefaz.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LabelUrlSefaz.Name = "LabelUrlSefaz"
        Me.LabelUrlSefaz.Size = New System.Drawing.Size(78, 19)
        Me.LabelUrlSefaz.TabIndex = 38
        Me.LabelUrlSefaz.Text = "Url Sefaz"
        '
        'TextBoxArqCertificado
        '
        Me.TextBoxArqCertificado.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxArqCertificado.Location = New System.Drawing.Point(184, 443)
        Me.TextBoxArqCertificado.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.TextBoxArqCertificado.Name = "TextBoxArqCertificado"
        Me.TextBoxArqCertificado.Size = New System.Drawing.Size(188, 26)
        Me.TextBoxArqCertificado.TabIndex = 44
        '
        'LabelArqCertificado
        '
        Me.LabelArqCertificado.AutoSize = True
        Me.LabelArqCertificado.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelArqCertificado.Location = New System.Drawing.Point(20, 446)
        Me.LabelArqCertificado.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LabelArqCertificado.Name = "LabelArqCertificado"
        Me.LabelArqCertificado.Size = New System.Drawing.Size(156, 19)
        Me.LabelArqCertificado.TabIndex = 43
        Me.LabelArqCertificado.Text = "Arquivo Certificado"
        '
        'TextBoxSenhaCertificado
        '
        Me.TextBoxSenhaCertificado.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSenhaCertificado.Location = New System.Drawing.Point(565, 443)
        Me.TextBoxSenhaCertificado.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.TextBoxSenhaCertificado.Name = "TextBoxSenhaCertificado"
        Me.TextBoxSenhaCertificado.Size = New System.Drawing.Size(199, 26)
        Me.TextBoxSenhaCertificado.TabIndex = 46
        '
        'LabelSenhaCertificado
        '
        Me.LabelSenhaCertificado.AutoSize = True
        Me.LabelSenhaCertificado.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSenhaCertificado.Location = New System.Drawing.Point(395, 446)
        Me.LabelSenhaCertificado.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LabelSenhaCertificado.Name = "LabelSenhaCertificado"
        Me.LabelSenhaCertificado.Size = New System.Drawing.Size(145, 19)
        Me.LabelSenhaCertificado.TabIndex = 45
        Me.LabelSenhaCertificado.Text = "Senha Certificado"
        '
        'LabelTipoCertificado
        '
        Me.LabelTipoCertificado.AutoSize = True
        Me.LabelTipoCertificado.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTipoCertificado.Location = New System.Drawing.Point(20, 414)
        Me.LabelTipoCertificado.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.LabelTipoCertificado.Name = "LabelTipoCertificado"
        Me.LabelTipoCertificado.Size = New System.Drawing.Size(154, 19)
        Me.LabelTipoCertificado.TabIndex = 40
        Me.LabelTipoCertificado.Text = "Tipo do Certificado"
        '
        'RadioButtonTpCertA1
        '
        Me.RadioButtonTpCertA1.AutoSize = True
        Me.RadioButtonTpCertA1.Location = New System.Drawing.Point(184, 412)
        Me.RadioButtonTpCertA1.Name = "RadioButtonTpCertA1"
        Me.RadioButtonTpCertA1.Size = New System.Drawing.Size(47, 23)
        Me.RadioButtonTpCertA1.TabIndex = 41
        Me.RadioButtonTpCertA1.TabStop = True
        Me.RadioButtonTpCertA1.Text = "A1"
        Me.RadioButtonTpCertA1.UseVisualStyleBackColor = True
        '
        'RadioButtonTpCertA3
        '
        Me.RadioButtonTpCertA3.AutoSize = True
        Me.RadioButtonTpCertA3.Location = New System.Drawing.Point(325, 412)
        Me.RadioButtonTpCertA3.Name = "RadioButtonTpCertA3"
        Me.RadioButtonTpCertA3.Size = New System.Drawing.Size(47, 23)
        Me.RadioButtonTpCertA3.TabIndex = 42
        Me.RadioButtonTpCertA3.TabStop = True
        Me.RadioButtonTpCertA3.Text = "A3"
        Me.RadioButtonTpCertA3.UseVisualStyleBackColor = True
        '
        'ConfigMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 538)
        Me.ControlBox = False
        Me.Controls.Add(Me.RadioButtonTpCertA3)
        Me.Controls.Add(Me.RadioButtonTpCertA1)
        Me.Controls.Add(Me.LabelTipoCertificado)
        Me.Controls.Add(Me.TextBoxSenhaCertificado)
        Me.Controls.Add(Me.LabelSenhaCertificado)
        Me.Controls.Add(Me.TextBoxArqCertificado)
        Me.Controls.Add(Me.LabelArqCertificado)
        Me.Controls.Add(Me.TextBoxUrlSefaz)
        Me.Controls.Add(Me.LabelUrlSefaz)
        Me.Controls.Add(Me.TextBoxNrCredenciamento)
        Me.Controls.Add(Me.LabelNrCredenciamento)
        Me.Controls.Add(Me.CodigoNacionalTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MD5TextBox)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.nomepafTextBox)
        Me.Controls.Add(Me.VersaoPafTextBox)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.MunicipalTextBox)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.EstadualTextBox)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.cnpjTextBox)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SerieLabel)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.idfabricanteTextBox)
        Me.Controls.Add(Me.verdllabTextBox)
        Me.Controls.Add(Me.horaisntTextBox)
        Me.Controls.Add(Me.versaosbTextBox)
        Me.Controls.Add(Me.TipoTextBox)
        Me.Controls.Add(Me.NumeroUsuariotextBox)
        Me.Controls.Add(Me.NSequencialTextBox)
        Me.Controls.Add(Me.dataisntsbTextBox)
        Me.Controls.Add(Me.modeloTextBox)
        Me.Controls.Add(Me.marcaTextBox)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.dataisntsbLabel)
        Me.Controls.Add(Me.modeloLabel)
        Me.Controls.Add(Me.marcaLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "ConfigMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados ECF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents marcaLabel As Label
    Friend WithEvents modeloLabel As Label
    Friend WithEvents dataisntsbLabel As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents marcaTextBox As TextBox
    Friend WithEvents modeloTextBox As TextBox
    Friend WithEvents dataisntsbTextBox As TextBox
    Friend WithEvents NSequencialTextBox As TextBox
    Friend WithEvents NumeroUsuariotextBox As TextBox
    Friend WithEvents TipoTextBox As TextBox
    Friend WithEvents versaosbTextBox As TextBox
    Friend WithEvents horaisntTextBox As TextBox
    Friend WithEvents verdllabTextBox As TextBox
    Friend WithEvents idfabricanteTextBox As TextBox
    Friend WithEvents f12Button As Button
    Friend WithEvents f9Button As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents SerieLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents cnpjTextBox As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents EstadualTextBox As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents MunicipalTextBox As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents VersaoPafTextBox As TextBox
    Friend WithEvents nomepafTextBox As TextBox
    Friend WithEvents Label29 As Label
    Friend WithEvents MD5TextBox As TextBox
    Friend WithEvents CodigoNacionalTextBox As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBoxNrCredenciamento As TextBox
    Friend WithEvents LabelNrCredenciamento As Label
    Friend WithEvents TextBoxUrlSefaz As TextBox
    Friend WithEvents LabelUrlSefaz As Label
    Friend WithEvents TextBoxArqCertificado As TextBox
    Friend WithEvents LabelArqCertificado As Label
    Friend WithEvents TextBoxSenhaCertificado As TextBox
    Friend WithEvents LabelSenhaCertificado As Label
    Friend WithEvents LabelTipoCertificado As Label
    Friend WithEvents RadioButtonTpCertA1 As RadioButton
    Friend WithEvents RadioButtonTpCertA3 As RadioButton
    Friend WithEvents ToolTip1 As ToolTip
End Class
