<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRegInventario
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRegInventario))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.VlrTotalLabel = New System.Windows.Forms.Label()
        Me.IcmsLabel = New System.Windows.Forms.Label()
        Me.VlrTributadoLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.FantasiaTextBox = New System.Windows.Forms.TextBox()
        Me.InscricaoTextBox = New System.Windows.Forms.TextBox()
        Me.PeriodoTextBox = New System.Windows.Forms.TextBox()
        Me.CidadeTextBox = New System.Windows.Forms.TextBox()
        Me.EnderecoTextBox = New System.Windows.Forms.TextBox()
        Me.CcmTextBox = New System.Windows.Forms.TextBox()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.UFTextBox = New System.Windows.Forms.TextBox()
        Me.CnpjMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(9, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(473, 2)
        Me.Label1.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 318)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(473, 2)
        Me.Label2.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(12, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(131, 18)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Total em Estoque"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(151, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 10
        '
        'VlrTotalLabel
        '
        Me.VlrTotalLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrTotalLabel.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.VlrTotalLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrTotalLabel.Location = New System.Drawing.Point(143, 13)
        Me.VlrTotalLabel.Name = "VlrTotalLabel"
        Me.VlrTotalLabel.Size = New System.Drawing.Size(159, 22)
        Me.VlrTotalLabel.TabIndex = 30
        Me.VlrTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IcmsLabel
        '
        Me.IcmsLabel.AutoSize = True
        Me.IcmsLabel.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.IcmsLabel.Location = New System.Drawing.Point(311, 15)
        Me.IcmsLabel.Name = "IcmsLabel"
        Me.IcmsLabel.Size = New System.Drawing.Size(40, 18)
        Me.IcmsLabel.TabIndex = 31
        Me.IcmsLabel.Text = "Icms"
        '
        'VlrTributadoLabel
        '
        Me.VlrTributadoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VlrTributadoLabel.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.VlrTributadoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VlrTributadoLabel.Location = New System.Drawing.Point(357, 13)
        Me.VlrTributadoLabel.Name = "VlrTributadoLabel"
        Me.VlrTributadoLabel.Size = New System.Drawing.Size(113, 22)
        Me.VlrTributadoLabel.TabIndex = 32
        Me.VlrTributadoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(17, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(460, 230)
        Me.Label7.TabIndex = 33
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(30, 60)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 16)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Fantasia"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(30, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 16)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Inscrição"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(30, 120)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "C.N.P.J."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(30, 150)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Período"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(30, 180)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 16)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "Cidade"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(30, 210)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 16)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "Endereço"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(30, 240)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 16)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "CCM"
        '
        'FantasiaTextBox
        '
        Me.FantasiaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.FantasiaTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.FantasiaTextBox.Location = New System.Drawing.Point(98, 53)
        Me.FantasiaTextBox.MaxLength = 50
        Me.FantasiaTextBox.Name = "FantasiaTextBox"
        Me.FantasiaTextBox.Size = New System.Drawing.Size(372, 23)
        Me.FantasiaTextBox.TabIndex = 1
        '
        'InscricaoTextBox
        '
        Me.InscricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.InscricaoTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.InscricaoTextBox.Location = New System.Drawing.Point(99, 83)
        Me.InscricaoTextBox.MaxLength = 15
        Me.InscricaoTextBox.Name = "InscricaoTextBox"
        Me.InscricaoTextBox.Size = New System.Drawing.Size(204, 23)
        Me.InscricaoTextBox.TabIndex = 2
        '
        'PeriodoTextBox
        '
        Me.PeriodoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PeriodoTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.PeriodoTextBox.Location = New System.Drawing.Point(99, 143)
        Me.PeriodoTextBox.Name = "PeriodoTextBox"
        Me.PeriodoTextBox.Size = New System.Drawing.Size(204, 23)
        Me.PeriodoTextBox.TabIndex = 4
        '
        'CidadeTextBox
        '
        Me.CidadeTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CidadeTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CidadeTextBox.Location = New System.Drawing.Point(98, 173)
        Me.CidadeTextBox.MaxLength = 30
        Me.CidadeTextBox.Name = "CidadeTextBox"
        Me.CidadeTextBox.Size = New System.Drawing.Size(267, 23)
        Me.CidadeTextBox.TabIndex = 5
        '
        'EnderecoTextBox
        '
        Me.EnderecoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EnderecoTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.EnderecoTextBox.Location = New System.Drawing.Point(98, 203)
        Me.EnderecoTextBox.MaxLength = 50
        Me.EnderecoTextBox.Name = "EnderecoTextBox"
        Me.EnderecoTextBox.Size = New System.Drawing.Size(372, 23)
        Me.EnderecoTextBox.TabIndex = 7
        '
        'CcmTextBox
        '
        Me.CcmTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CcmTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CcmTextBox.Location = New System.Drawing.Point(99, 237)
        Me.CcmTextBox.Name = "CcmTextBox"
        Me.CcmTextBox.Size = New System.Drawing.Size(204, 23)
        Me.CcmTextBox.TabIndex = 8
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(58, 279)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(85, 35)
        Me.F7Button.TabIndex = 48
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(347, 279)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(85, 35)
        Me.F9Button.TabIndex = 50
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(1, 315)
        Me.Label4.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(483, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(1, 315)
        Me.Label3.TabIndex = 52
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(386, 180)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(25, 16)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "UF"
        '
        'UFTextBox
        '
        Me.UFTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.UFTextBox.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.UFTextBox.Location = New System.Drawing.Point(417, 173)
        Me.UFTextBox.MaxLength = 2
        Me.UFTextBox.Name = "UFTextBox"
        Me.UFTextBox.Size = New System.Drawing.Size(53, 23)
        Me.UFTextBox.TabIndex = 6
        '
        'CnpjMaskedTextBox
        '
        Me.CnpjMaskedTextBox.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CnpjMaskedTextBox.Location = New System.Drawing.Point(99, 112)
        Me.CnpjMaskedTextBox.Mask = "##,###,###/####-##"
        Me.CnpjMaskedTextBox.Name = "CnpjMaskedTextBox"
        Me.CnpjMaskedTextBox.Size = New System.Drawing.Size(204, 25)
        Me.CnpjMaskedTextBox.TabIndex = 3
        '
        'FormRegInventario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.CnpjMaskedTextBox)
        Me.Controls.Add(Me.UFTextBox)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.CcmTextBox)
        Me.Controls.Add(Me.EnderecoTextBox)
        Me.Controls.Add(Me.CidadeTextBox)
        Me.Controls.Add(Me.PeriodoTextBox)
        Me.Controls.Add(Me.InscricaoTextBox)
        Me.Controls.Add(Me.FantasiaTextBox)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.VlrTributadoLabel)
        Me.Controls.Add(Me.IcmsLabel)
        Me.Controls.Add(Me.VlrTotalLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.KeyPreview = True
        Me.Name = "FormRegInventario"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registro de Inventário"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents VlrTotalLabel As System.Windows.Forms.Label
    Friend WithEvents IcmsLabel As System.Windows.Forms.Label
    Friend WithEvents VlrTributadoLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents FantasiaTextBox As TextBox
    Public WithEvents InscricaoTextBox As TextBox
    Public WithEvents PeriodoTextBox As TextBox
    Public WithEvents CidadeTextBox As TextBox
    Public WithEvents EnderecoTextBox As TextBox
    Public WithEvents CcmTextBox As TextBox
    Public WithEvents UFTextBox As TextBox
    Friend WithEvents CnpjMaskedTextBox As MaskedTextBox
End Class
