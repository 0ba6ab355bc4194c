<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormManutencao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormManutencao))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UsuarioTextBox = New System.Windows.Forms.TextBox()
        Me.MotivoTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EntradaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.SaidaMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Saida2MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Entrada2MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Saida3MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Entrada3MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Saida4MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Entrada4MaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Usuário"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(546, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 19)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Data"
        '
        'UsuarioTextBox
        '
        Me.UsuarioTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsuarioTextBox.Location = New System.Drawing.Point(100, 13)
        Me.UsuarioTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.UsuarioTextBox.Name = "UsuarioTextBox"
        Me.UsuarioTextBox.Size = New System.Drawing.Size(426, 26)
        Me.UsuarioTextBox.TabIndex = 0
        '
        'MotivoTextBox
        '
        Me.MotivoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MotivoTextBox.Location = New System.Drawing.Point(17, 156)
        Me.MotivoTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MotivoTextBox.Multiline = True
        Me.MotivoTextBox.Name = "MotivoTextBox"
        Me.MotivoTextBox.Size = New System.Drawing.Size(686, 138)
        Me.MotivoTextBox.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.DarkRed
        Me.Label11.Location = New System.Drawing.Point(17, 126)
        Me.Label11.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(62, 21)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Motivo"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EntradaMaskedTextBox
        '
        Me.EntradaMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntradaMaskedTextBox.Location = New System.Drawing.Point(14, 84)
        Me.EntradaMaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.EntradaMaskedTextBox.Mask = "90:00:00"
        Me.EntradaMaskedTextBox.Name = "EntradaMaskedTextBox"
        Me.EntradaMaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.EntradaMaskedTextBox.TabIndex = 2
        Me.EntradaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SaidaMaskedTextBox
        '
        Me.SaidaMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaidaMaskedTextBox.Location = New System.Drawing.Point(101, 84)
        Me.SaidaMaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.SaidaMaskedTextBox.Mask = "90:00:00"
        Me.SaidaMaskedTextBox.Name = "SaidaMaskedTextBox"
        Me.SaidaMaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.SaidaMaskedTextBox.TabIndex = 3
        Me.SaidaMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(600, 13)
        Me.DataMaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.DataMaskedTextBox.Mask = "00/00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(89, 26)
        Me.DataMaskedTextBox.TabIndex = 1
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataMaskedTextBox.ValidatingType = GetType(Date)
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(266, 313)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(77, 36)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.f12Button.Location = New System.Drawing.Point(372, 313)
        Me.f12Button.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(77, 36)
        Me.f12Button.TabIndex = 12
        Me.f12Button.Text = "F12"
        Me.f12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(22, 57)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 19)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Entrada"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(108, 57)
        Me.Label4.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 19)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Saida"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(281, 57)
        Me.Label5.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 19)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Saida"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(196, 57)
        Me.Label6.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 19)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Entrada"
        '
        'Saida2MaskedTextBox
        '
        Me.Saida2MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Saida2MaskedTextBox.Location = New System.Drawing.Point(275, 84)
        Me.Saida2MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Saida2MaskedTextBox.Mask = "90:00:00"
        Me.Saida2MaskedTextBox.Name = "Saida2MaskedTextBox"
        Me.Saida2MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Saida2MaskedTextBox.TabIndex = 5
        Me.Saida2MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Entrada2MaskedTextBox
        '
        Me.Entrada2MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Entrada2MaskedTextBox.Location = New System.Drawing.Point(188, 84)
        Me.Entrada2MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Entrada2MaskedTextBox.Mask = "90:00:00"
        Me.Entrada2MaskedTextBox.Name = "Entrada2MaskedTextBox"
        Me.Entrada2MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Entrada2MaskedTextBox.TabIndex = 4
        Me.Entrada2MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(465, 57)
        Me.Label7.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 19)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Saida"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(368, 57)
        Me.Label8.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 19)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Entrada"
        '
        'Saida3MaskedTextBox
        '
        Me.Saida3MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Saida3MaskedTextBox.Location = New System.Drawing.Point(449, 84)
        Me.Saida3MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Saida3MaskedTextBox.Mask = "90:00:00"
        Me.Saida3MaskedTextBox.Name = "Saida3MaskedTextBox"
        Me.Saida3MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Saida3MaskedTextBox.TabIndex = 7
        Me.Saida3MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Entrada3MaskedTextBox
        '
        Me.Entrada3MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Entrada3MaskedTextBox.Location = New System.Drawing.Point(362, 84)
        Me.Entrada3MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Entrada3MaskedTextBox.Mask = "90:00:00"
        Me.Entrada3MaskedTextBox.Name = "Entrada3MaskedTextBox"
        Me.Entrada3MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Entrada3MaskedTextBox.TabIndex = 6
        Me.Entrada3MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(637, 57)
        Me.Label9.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 19)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Saida"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(544, 57)
        Me.Label10.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 19)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Entrada"
        '
        'Saida4MaskedTextBox
        '
        Me.Saida4MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Saida4MaskedTextBox.Location = New System.Drawing.Point(626, 84)
        Me.Saida4MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Saida4MaskedTextBox.Mask = "90:00:00"
        Me.Saida4MaskedTextBox.Name = "Saida4MaskedTextBox"
        Me.Saida4MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Saida4MaskedTextBox.TabIndex = 9
        Me.Saida4MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Entrada4MaskedTextBox
        '
        Me.Entrada4MaskedTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Entrada4MaskedTextBox.Location = New System.Drawing.Point(539, 84)
        Me.Entrada4MaskedTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Entrada4MaskedTextBox.Mask = "90:00:00"
        Me.Entrada4MaskedTextBox.Name = "Entrada4MaskedTextBox"
        Me.Entrada4MaskedTextBox.Size = New System.Drawing.Size(77, 26)
        Me.Entrada4MaskedTextBox.TabIndex = 8
        Me.Entrada4MaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(4, 363)
        Me.Label12.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(703, 2)
        Me.Label12.TabIndex = 38
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(4, 5)
        Me.Label13.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(703, 2)
        Me.Label13.TabIndex = 39
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(4, 5)
        Me.Label14.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(2, 360)
        Me.Label14.TabIndex = 40
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(705, 5)
        Me.Label15.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(2, 360)
        Me.Label15.TabIndex = 41
        '
        'FormManutencao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(713, 371)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Saida4MaskedTextBox)
        Me.Controls.Add(Me.Entrada4MaskedTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Saida3MaskedTextBox)
        Me.Controls.Add(Me.Entrada3MaskedTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Saida2MaskedTextBox)
        Me.Controls.Add(Me.Entrada2MaskedTextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Controls.Add(Me.SaidaMaskedTextBox)
        Me.Controls.Add(Me.EntradaMaskedTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.MotivoTextBox)
        Me.Controls.Add(Me.UsuarioTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormManutencao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manutenção de Ponto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents UsuarioTextBox As TextBox
    Friend WithEvents MotivoTextBox As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents EntradaMaskedTextBox As MaskedTextBox
    Friend WithEvents SaidaMaskedTextBox As MaskedTextBox
    Friend WithEvents DataMaskedTextBox As MaskedTextBox
    Friend WithEvents F9Button As Button
    Friend WithEvents f12Button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Saida2MaskedTextBox As MaskedTextBox
    Friend WithEvents Entrada2MaskedTextBox As MaskedTextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Saida3MaskedTextBox As MaskedTextBox
    Friend WithEvents Entrada3MaskedTextBox As MaskedTextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Saida4MaskedTextBox As MaskedTextBox
    Friend WithEvents Entrada4MaskedTextBox As MaskedTextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
End Class
