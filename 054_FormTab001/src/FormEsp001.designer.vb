<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEsp001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEsp001))
        Me.label22 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.SituacaocomboBox = New System.Windows.Forms.ComboBox()
        Me.TributacaotextBox = New System.Windows.Forms.TextBox()
        Me.label17 = New System.Windows.Forms.Label()
        Me.TributacaocomboBox = New System.Windows.Forms.ComboBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.F8button = New System.Windows.Forms.Button()
        Me.F12button = New System.Windows.Forms.Button()
        Me.F9button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.CFOPcomboBox = New System.Windows.Forms.ComboBox()
        Me.label21 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DesoneradoTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DesoneracaoComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'label22
        '
        Me.label22.AutoSize = True
        Me.label22.Location = New System.Drawing.Point(448, 86)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(25, 19)
        Me.label22.TabIndex = 116
        Me.label22.Text = "%"
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.Location = New System.Drawing.Point(14, 127)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(76, 19)
        Me.label16.TabIndex = 115
        Me.label16.Text = "Situação"
        '
        'SituacaocomboBox
        '
        Me.SituacaocomboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SituacaocomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SituacaocomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SituacaocomboBox.FormattingEnabled = True
        Me.SituacaocomboBox.Location = New System.Drawing.Point(110, 124)
        Me.SituacaocomboBox.Name = "SituacaocomboBox"
        Me.SituacaocomboBox.Size = New System.Drawing.Size(367, 27)
        Me.SituacaocomboBox.TabIndex = 4
        '
        'TributacaotextBox
        '
        Me.TributacaotextBox.HideSelection = False
        Me.TributacaotextBox.Location = New System.Drawing.Point(387, 83)
        Me.TributacaotextBox.Name = "TributacaotextBox"
        Me.TributacaotextBox.Size = New System.Drawing.Size(57, 26)
        Me.TributacaotextBox.TabIndex = 3
        Me.TributacaotextBox.Text = "0,00"
        Me.TributacaotextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.Location = New System.Drawing.Point(14, 86)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(90, 19)
        Me.label17.TabIndex = 114
        Me.label17.Text = "Tributação"
        '
        'TributacaocomboBox
        '
        Me.TributacaocomboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.TributacaocomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TributacaocomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TributacaocomboBox.FormattingEnabled = True
        Me.TributacaocomboBox.Location = New System.Drawing.Point(110, 83)
        Me.TributacaocomboBox.Name = "TributacaocomboBox"
        Me.TributacaocomboBox.Size = New System.Drawing.Size(271, 27)
        Me.TributacaocomboBox.TabIndex = 2
        '
        'label13
        '
        Me.label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.label13.Location = New System.Drawing.Point(5, 287)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(478, 2)
        Me.label13.TabIndex = 117
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 235)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(478, 2)
        Me.Label1.TabIndex = 118
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(478, 2)
        Me.Label2.TabIndex = 119
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 284)
        Me.Label3.TabIndex = 120
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(483, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 285)
        Me.Label4.TabIndex = 121
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 19)
        Me.Label5.TabIndex = 122
        Me.Label5.Text = "Código"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 47)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 19)
        Me.Label6.TabIndex = 123
        Me.Label6.Text = "Descrição"
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Enabled = False
        Me.CodigoTextBox.Location = New System.Drawing.Point(110, 10)
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(198, 26)
        Me.CodigoTextBox.TabIndex = 0
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Enabled = False
        Me.DescricaoTextBox.Location = New System.Drawing.Point(110, 47)
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(367, 26)
        Me.DescricaoTextBox.TabIndex = 1
        '
        'F8button
        '
        Me.F8button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F8button.Image = CType(resources.GetObject("F8button.Image"), System.Drawing.Image)
        Me.F8button.Location = New System.Drawing.Point(206, 243)
        Me.F8button.Name = "F8button"
        Me.F8button.Size = New System.Drawing.Size(75, 35)
        Me.F8button.TabIndex = 8
        Me.F8button.Text = "F8"
        Me.F8button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F8button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F8button.UseVisualStyleBackColor = True
        '
        'F12button
        '
        Me.F12button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12button.Image = CType(resources.GetObject("F12button.Image"), System.Drawing.Image)
        Me.F12button.Location = New System.Drawing.Point(366, 243)
        Me.F12button.Name = "F12button"
        Me.F12button.Size = New System.Drawing.Size(75, 35)
        Me.F12button.TabIndex = 10
        Me.F12button.Text = "F12"
        Me.F12button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12button.UseVisualStyleBackColor = True
        '
        'F9button
        '
        Me.F9button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9button.Image = CType(resources.GetObject("F9button.Image"), System.Drawing.Image)
        Me.F9button.Location = New System.Drawing.Point(286, 243)
        Me.F9button.Name = "F9button"
        Me.F9button.Size = New System.Drawing.Size(75, 35)
        Me.F9button.TabIndex = 9
        Me.F9button.Text = "F9"
        Me.F9button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(126, 243)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(75, 35)
        Me.F4Button.TabIndex = 7
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(46, 243)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(75, 35)
        Me.F3Button.TabIndex = 6
        Me.F3Button.Text = "F3"
        Me.F3Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'CFOPcomboBox
        '
        Me.CFOPcomboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.CFOPcomboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CFOPcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CFOPcomboBox.FormattingEnabled = True
        Me.CFOPcomboBox.Location = New System.Drawing.Point(110, 202)
        Me.CFOPcomboBox.Name = "CFOPcomboBox"
        Me.CFOPcomboBox.Size = New System.Drawing.Size(148, 27)
        Me.CFOPcomboBox.TabIndex = 5
        '
        'label21
        '
        Me.label21.AutoSize = True
        Me.label21.Location = New System.Drawing.Point(14, 205)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(54, 19)
        Me.label21.TabIndex = 132
        Me.label21.Text = "CFOP"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(450, 166)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 19)
        Me.Label7.TabIndex = 136
        Me.Label7.Text = "%"
        '
        'DesoneradoTextBox
        '
        Me.DesoneradoTextBox.HideSelection = False
        Me.DesoneradoTextBox.Location = New System.Drawing.Point(389, 163)
        Me.DesoneradoTextBox.Name = "DesoneradoTextBox"
        Me.DesoneradoTextBox.Size = New System.Drawing.Size(57, 26)
        Me.DesoneradoTextBox.TabIndex = 134
        Me.DesoneradoTextBox.Text = "0,00"
        Me.DesoneradoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 166)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(166, 19)
        Me.Label8.TabIndex = 135
        Me.Label8.Text = "Motivo Desoneração"
        '
        'DesoneracaoComboBox
        '
        Me.DesoneracaoComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DesoneracaoComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DesoneracaoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DesoneracaoComboBox.FormattingEnabled = True
        Me.DesoneracaoComboBox.Location = New System.Drawing.Point(190, 163)
        Me.DesoneracaoComboBox.Name = "DesoneracaoComboBox"
        Me.DesoneracaoComboBox.Size = New System.Drawing.Size(191, 27)
        Me.DesoneracaoComboBox.TabIndex = 133
        '
        'FormEsp001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(489, 296)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DesoneradoTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DesoneracaoComboBox)
        Me.Controls.Add(Me.CFOPcomboBox)
        Me.Controls.Add(Me.label21)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.F8button)
        Me.Controls.Add(Me.F12button)
        Me.Controls.Add(Me.F9button)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.label13)
        Me.Controls.Add(Me.label22)
        Me.Controls.Add(Me.label16)
        Me.Controls.Add(Me.SituacaocomboBox)
        Me.Controls.Add(Me.TributacaotextBox)
        Me.Controls.Add(Me.label17)
        Me.Controls.Add(Me.TributacaocomboBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormEsp001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Operação Especial"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label22 As System.Windows.Forms.Label
    Private WithEvents label16 As System.Windows.Forms.Label
    Private WithEvents SituacaocomboBox As System.Windows.Forms.ComboBox
    Private WithEvents TributacaotextBox As System.Windows.Forms.TextBox
    Private WithEvents label17 As System.Windows.Forms.Label
    Private WithEvents TributacaocomboBox As System.Windows.Forms.ComboBox
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CodigoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Private WithEvents F8button As System.Windows.Forms.Button
    Private WithEvents F12button As System.Windows.Forms.Button
    Private WithEvents F9button As System.Windows.Forms.Button
    Private WithEvents F4Button As System.Windows.Forms.Button
    Private WithEvents F3Button As System.Windows.Forms.Button
    Private WithEvents CFOPcomboBox As System.Windows.Forms.ComboBox
    Private WithEvents label21 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents DesoneradoTextBox As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents DesoneracaoComboBox As System.Windows.Forms.ComboBox
End Class
