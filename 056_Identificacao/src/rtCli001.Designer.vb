<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rtCli001
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rtCli001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cliTextBox = New System.Windows.Forms.TextBox()
        Me.depTextBox = New System.Windows.Forms.TextBox()
        Me.depDepTextBox = New System.Windows.Forms.TextBox()
        Me.obsTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.debDepLabel = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.limDepLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.sldDepLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.debCliLabel = New System.Windows.Forms.Label()
        Me.limCliLabel = New System.Windows.Forms.Label()
        Me.sldCliLabel = New System.Windows.Forms.Label()
        Me.descLabel = New System.Windows.Forms.Label()
        Me.pagtoLabel = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.FechamentoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Cliente"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(23, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Débito"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(196, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Limite"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(339, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 15)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Saldo"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(346, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "% Desconto"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(233, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 15)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "% Pagto"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(468, 2)
        Me.Label7.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 235)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(467, 2)
        Me.Label8.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(2, 227)
        Me.Label9.TabIndex = 28
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(479, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(2, 227)
        Me.Label10.TabIndex = 31
        '
        'cliTextBox
        '
        Me.cliTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.cliTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cliTextBox.Location = New System.Drawing.Point(101, 20)
        Me.cliTextBox.MaxLength = 50
        Me.cliTextBox.Name = "cliTextBox"
        Me.cliTextBox.Size = New System.Drawing.Size(372, 21)
        Me.cliTextBox.TabIndex = 1
        '
        'depTextBox
        '
        Me.depTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.depTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.depTextBox.Location = New System.Drawing.Point(101, 127)
        Me.depTextBox.MaxLength = 50
        Me.depTextBox.Name = "depTextBox"
        Me.depTextBox.Size = New System.Drawing.Size(372, 21)
        Me.depTextBox.TabIndex = 15
        '
        'depDepTextBox
        '
        Me.depDepTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.depDepTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.depDepTextBox.Location = New System.Drawing.Point(101, 154)
        Me.depDepTextBox.MaxLength = 50
        Me.depDepTextBox.Name = "depDepTextBox"
        Me.depDepTextBox.Size = New System.Drawing.Size(372, 21)
        Me.depDepTextBox.TabIndex = 17
        '
        'obsTextBox
        '
        Me.obsTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.obsTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.obsTextBox.Location = New System.Drawing.Point(101, 205)
        Me.obsTextBox.MaxLength = 50
        Me.obsTextBox.Name = "obsTextBox"
        Me.obsTextBox.Size = New System.Drawing.Size(136, 21)
        Me.obsTextBox.TabIndex = 25
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(23, 130)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 15)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Dependente"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(23, 157)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(54, 15)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Dep/Dep"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(23, 182)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(43, 15)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Débito"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(23, 208)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 15)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Observação"
        '
        'debDepLabel
        '
        Me.debDepLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.debDepLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.debDepLabel.Location = New System.Drawing.Point(101, 181)
        Me.debDepLabel.Name = "debDepLabel"
        Me.debDepLabel.Size = New System.Drawing.Size(89, 18)
        Me.debDepLabel.TabIndex = 19
        Me.debDepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(196, 182)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(42, 15)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "Limite"
        '
        'limDepLabel
        '
        Me.limDepLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.limDepLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.limDepLabel.ForeColor = System.Drawing.Color.Red
        Me.limDepLabel.Location = New System.Drawing.Point(244, 180)
        Me.limDepLabel.Name = "limDepLabel"
        Me.limDepLabel.Size = New System.Drawing.Size(89, 17)
        Me.limDepLabel.TabIndex = 21
        Me.limDepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(339, 182)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(39, 15)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "Saldo"
        '
        'sldDepLabel
        '
        Me.sldDepLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.sldDepLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sldDepLabel.ForeColor = System.Drawing.Color.Red
        Me.sldDepLabel.Location = New System.Drawing.Point(384, 182)
        Me.sldDepLabel.Name = "sldDepLabel"
        Me.sldDepLabel.Size = New System.Drawing.Size(89, 17)
        Me.sldDepLabel.TabIndex = 23
        Me.sldDepLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 121)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(468, 2)
        Me.Label20.TabIndex = 29
        '
        'debCliLabel
        '
        Me.debCliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.debCliLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.debCliLabel.Location = New System.Drawing.Point(101, 87)
        Me.debCliLabel.Name = "debCliLabel"
        Me.debCliLabel.Size = New System.Drawing.Size(89, 18)
        Me.debCliLabel.TabIndex = 9
        Me.debCliLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'limCliLabel
        '
        Me.limCliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.limCliLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.limCliLabel.ForeColor = System.Drawing.Color.Red
        Me.limCliLabel.Location = New System.Drawing.Point(244, 87)
        Me.limCliLabel.Name = "limCliLabel"
        Me.limCliLabel.Size = New System.Drawing.Size(89, 18)
        Me.limCliLabel.TabIndex = 11
        Me.limCliLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sldCliLabel
        '
        Me.sldCliLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.sldCliLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sldCliLabel.ForeColor = System.Drawing.Color.Red
        Me.sldCliLabel.Location = New System.Drawing.Point(384, 87)
        Me.sldCliLabel.Name = "sldCliLabel"
        Me.sldCliLabel.Size = New System.Drawing.Size(89, 18)
        Me.sldCliLabel.TabIndex = 13
        Me.sldCliLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'descLabel
        '
        Me.descLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.descLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descLabel.Location = New System.Drawing.Point(425, 55)
        Me.descLabel.Name = "descLabel"
        Me.descLabel.Size = New System.Drawing.Size(48, 18)
        Me.descLabel.TabIndex = 7
        Me.descLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pagtoLabel
        '
        Me.pagtoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pagtoLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pagtoLabel.Location = New System.Drawing.Point(291, 55)
        Me.pagtoLabel.Name = "pagtoLabel"
        Me.pagtoLabel.Size = New System.Drawing.Size(49, 18)
        Me.pagtoLabel.TabIndex = 5
        Me.pagtoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(23, 56)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(77, 15)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "Fechamento"
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.Location = New System.Drawing.Point(287, 205)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(90, 25)
        Me.f9Button.TabIndex = 26
        Me.f9Button.Text = "F9"
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.Location = New System.Drawing.Point(383, 205)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(90, 25)
        Me.f12Button.TabIndex = 27
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'FechamentoMaskedTextBox
        '
        Me.FechamentoMaskedTextBox.Enabled = False
        Me.FechamentoMaskedTextBox.Location = New System.Drawing.Point(103, 55)
        Me.FechamentoMaskedTextBox.Mask = "00/00/0000"
        Me.FechamentoMaskedTextBox.Name = "FechamentoMaskedTextBox"
        Me.FechamentoMaskedTextBox.Size = New System.Drawing.Size(87, 20)
        Me.FechamentoMaskedTextBox.TabIndex = 3
        Me.FechamentoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FechamentoMaskedTextBox.ValidatingType = GetType(Date)
        '
        'rtCli001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 246)
        Me.Controls.Add(Me.FechamentoMaskedTextBox)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.pagtoLabel)
        Me.Controls.Add(Me.descLabel)
        Me.Controls.Add(Me.sldCliLabel)
        Me.Controls.Add(Me.limCliLabel)
        Me.Controls.Add(Me.debCliLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.sldDepLabel)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.limDepLabel)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.debDepLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.obsTextBox)
        Me.Controls.Add(Me.depDepTextBox)
        Me.Controls.Add(Me.depTextBox)
        Me.Controls.Add(Me.cliTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "rtCli001"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Consulta de Cliente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cliTextBox As System.Windows.Forms.TextBox
    Friend WithEvents depTextBox As System.Windows.Forms.TextBox
    Friend WithEvents depDepTextBox As System.Windows.Forms.TextBox
    Friend WithEvents obsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents debDepLabel As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents limDepLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents sldDepLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents debCliLabel As System.Windows.Forms.Label
    Friend WithEvents limCliLabel As System.Windows.Forms.Label
    Friend WithEvents sldCliLabel As System.Windows.Forms.Label
    Friend WithEvents descLabel As System.Windows.Forms.Label
    Friend WithEvents pagtoLabel As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents f12Button As System.Windows.Forms.Button
    Friend WithEvents FechamentoMaskedTextBox As System.Windows.Forms.MaskedTextBox
End Class
