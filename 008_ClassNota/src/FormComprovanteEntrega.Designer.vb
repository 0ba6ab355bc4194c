<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormComprovanteEntrega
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
    'Pode ser modificado utilizando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormComprovanteEntrega))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboBoxNroSerie = New System.Windows.Forms.ComboBox()
        Me.LabelNroSerie = New System.Windows.Forms.Label()
        Me.TEditNroNota = New ZenreRa.TEdit(Me.components)
        Me.LabelNroNota = New System.Windows.Forms.Label()
        Me.TEditDocumento = New ZenreRa.TEdit(Me.components)
        Me.LabelDocumento = New System.Windows.Forms.Label()
        Me.LabelNome = New System.Windows.Forms.Label()
        Me.lblMiddleLineTop = New System.Windows.Forms.Label()
        Me.TextBoxNome = New System.Windows.Forms.TextBox()
        Me.TEditLatitude = New ZenreRa.TEdit(Me.components)
        Me.LabelLatitude = New System.Windows.Forms.Label()
        Me.TEditLongitude = New ZenreRa.TEdit(Me.components)
        Me.LabelLongitude = New System.Windows.Forms.Label()
        Me.MaskedTextBoxdhEntrega = New System.Windows.Forms.MaskedTextBox()
        Me.LabeldhEntrega = New System.Windows.Forms.Label()
        Me.ButtonAnexar = New System.Windows.Forms.Button()
        Me.TextBoxAnexo = New System.Windows.Forms.TextBox()
        Me.LabelFusoEntrega = New System.Windows.Forms.Label()
        Me.MaskedTextBoxFusoEntrega = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(194, 367)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 26
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(102, 367)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 25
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
        Me.lblTopLine.Size = New System.Drawing.Size(353, 2)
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
        Me.lblRightLine.Location = New System.Drawing.Point(359, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(1, 395)
        Me.lblRightLine.TabIndex = 2
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(7, 359)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(353, 2)
        Me.lblMiddleLineBottom.TabIndex = 4
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(8, 404)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(353, 2)
        Me.lblBottomLine.TabIndex = 5
        '
        'ComboBoxNroSerie
        '
        Me.ComboBoxNroSerie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNroSerie.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxNroSerie.FormattingEnabled = True
        Me.ComboBoxNroSerie.Location = New System.Drawing.Point(94, 17)
        Me.ComboBoxNroSerie.Name = "ComboBoxNroSerie"
        Me.ComboBoxNroSerie.Size = New System.Drawing.Size(244, 24)
        Me.ComboBoxNroSerie.TabIndex = 7
        '
        'LabelNroSerie
        '
        Me.LabelNroSerie.AutoSize = True
        Me.LabelNroSerie.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroSerie.Location = New System.Drawing.Point(26, 20)
        Me.LabelNroSerie.Name = "LabelNroSerie"
        Me.LabelNroSerie.Size = New System.Drawing.Size(48, 19)
        Me.LabelNroSerie.TabIndex = 6
        Me.LabelNroSerie.Text = "Série"
        '
        'TEditNroNota
        '
        Me.TEditNroNota.Decimais = 0
        Me.TEditNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditNroNota.InputType = ZenreRa.TEdit._ITipo.Inteiro
        Me.TEditNroNota.Location = New System.Drawing.Point(176, 47)
        Me.TEditNroNota.MaxLength = 17
        Me.TEditNroNota.Name = "TEditNroNota"
        Me.TEditNroNota.Negativo = False
        Me.TEditNroNota.Size = New System.Drawing.Size(162, 26)
        Me.TEditNroNota.TabIndex = 9
        '
        'LabelNroNota
        '
        Me.LabelNroNota.AutoSize = True
        Me.LabelNroNota.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNroNota.Location = New System.Drawing.Point(26, 50)
        Me.LabelNroNota.Name = "LabelNroNota"
        Me.LabelNroNota.Size = New System.Drawing.Size(45, 19)
        Me.LabelNroNota.TabIndex = 8
        Me.LabelNroNota.Text = "Nota"
        '
        'TEditDocumento
        '
        Me.TEditDocumento.Decimais = 0
        Me.TEditDocumento.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditDocumento.InputType = ZenreRa.TEdit._ITipo.Inteiro
        Me.TEditDocumento.Location = New System.Drawing.Point(176, 97)
        Me.TEditDocumento.MaxLength = 17
        Me.TEditDocumento.Name = "TEditDocumento"
        Me.TEditDocumento.Negativo = False
        Me.TEditDocumento.Size = New System.Drawing.Size(162, 26)
        Me.TEditDocumento.TabIndex = 13
        '
        'LabelDocumento
        '
        Me.LabelDocumento.AutoSize = True
        Me.LabelDocumento.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDocumento.Location = New System.Drawing.Point(26, 100)
        Me.LabelDocumento.Name = "LabelDocumento"
        Me.LabelDocumento.Size = New System.Drawing.Size(98, 19)
        Me.LabelDocumento.TabIndex = 12
        Me.LabelDocumento.Text = "Documento"
        '
        'LabelNome
        '
        Me.LabelNome.AutoSize = True
        Me.LabelNome.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNome.Location = New System.Drawing.Point(26, 132)
        Me.LabelNome.Name = "LabelNome"
        Me.LabelNome.Size = New System.Drawing.Size(54, 19)
        Me.LabelNome.TabIndex = 14
        Me.LabelNome.Text = "Nome"
        '
        'lblMiddleLineTop
        '
        Me.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineTop.Location = New System.Drawing.Point(9, 79)
        Me.lblMiddleLineTop.Name = "lblMiddleLineTop"
        Me.lblMiddleLineTop.Size = New System.Drawing.Size(353, 2)
        Me.lblMiddleLineTop.TabIndex = 3
        '
        'TextBoxNome
        '
        Me.TextBoxNome.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNome.Location = New System.Drawing.Point(94, 129)
        Me.TextBoxNome.Name = "TextBoxNome"
        Me.TextBoxNome.Size = New System.Drawing.Size(244, 26)
        Me.TextBoxNome.TabIndex = 15
        '
        'TEditLatitude
        '
        Me.TEditLatitude.Decimais = 4
        Me.TEditLatitude.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditLatitude.InputType = ZenreRa.TEdit._ITipo.Numero
        Me.TEditLatitude.Location = New System.Drawing.Point(176, 162)
        Me.TEditLatitude.MaxLength = 17
        Me.TEditLatitude.Name = "TEditLatitude"
        Me.TEditLatitude.Negativo = True
        Me.TEditLatitude.Size = New System.Drawing.Size(162, 26)
        Me.TEditLatitude.TabIndex = 17
        Me.TEditLatitude.Text = "0,0000"
        Me.TEditLatitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelLatitude
        '
        Me.LabelLatitude.AutoSize = True
        Me.LabelLatitude.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLatitude.Location = New System.Drawing.Point(26, 165)
        Me.LabelLatitude.Name = "LabelLatitude"
        Me.LabelLatitude.Size = New System.Drawing.Size(71, 19)
        Me.LabelLatitude.TabIndex = 16
        Me.LabelLatitude.Text = "Latitude"
        '
        'TEditLongitude
        '
        Me.TEditLongitude.Decimais = 4
        Me.TEditLongitude.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TEditLongitude.InputType = ZenreRa.TEdit._ITipo.Numero
        Me.TEditLongitude.Location = New System.Drawing.Point(176, 195)
        Me.TEditLongitude.MaxLength = 17
        Me.TEditLongitude.Name = "TEditLongitude"
        Me.TEditLongitude.Negativo = True
        Me.TEditLongitude.Size = New System.Drawing.Size(162, 26)
        Me.TEditLongitude.TabIndex = 19
        Me.TEditLongitude.Text = "0,0000"
        Me.TEditLongitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelLongitude
        '
        Me.LabelLongitude.AutoSize = True
        Me.LabelLongitude.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLongitude.Location = New System.Drawing.Point(26, 198)
        Me.LabelLongitude.Name = "LabelLongitude"
        Me.LabelLongitude.Size = New System.Drawing.Size(87, 19)
        Me.LabelLongitude.TabIndex = 18
        Me.LabelLongitude.Text = "Longitude"
        '
        'MaskedTextBoxdhEntrega
        '
        Me.MaskedTextBoxdhEntrega.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxdhEntrega.Location = New System.Drawing.Point(176, 228)
        Me.MaskedTextBoxdhEntrega.Mask = "00/00/0000 90:00:00"
        Me.MaskedTextBoxdhEntrega.Name = "MaskedTextBoxdhEntrega"
        Me.MaskedTextBoxdhEntrega.Size = New System.Drawing.Size(162, 26)
        Me.MaskedTextBoxdhEntrega.TabIndex = 21
        '
        'LabeldhEntrega
        '
        Me.LabeldhEntrega.AutoSize = True
        Me.LabeldhEntrega.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeldhEntrega.Location = New System.Drawing.Point(26, 231)
        Me.LabeldhEntrega.Name = "LabeldhEntrega"
        Me.LabeldhEntrega.Size = New System.Drawing.Size(149, 19)
        Me.LabeldhEntrega.TabIndex = 20
        Me.LabeldhEntrega.Text = "Data/Hora Entrega"
        '
        'ButtonAnexar
        '
        Me.ButtonAnexar.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAnexar.Location = New System.Drawing.Point(263, 292)
        Me.ButtonAnexar.Name = "ButtonAnexar"
        Me.ButtonAnexar.Size = New System.Drawing.Size(75, 30)
        Me.ButtonAnexar.TabIndex = 24
        Me.ButtonAnexar.Text = "Anexar"
        Me.ButtonAnexar.UseVisualStyleBackColor = True
        '
        'TextBoxAnexo
        '
        Me.TextBoxAnexo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxAnexo.Location = New System.Drawing.Point(30, 327)
        Me.TextBoxAnexo.Name = "TextBoxAnexo"
        Me.TextBoxAnexo.Size = New System.Drawing.Size(308, 20)
        Me.TextBoxAnexo.TabIndex = 27
        '
        'LabelFusoEntrega
        '
        Me.LabelFusoEntrega.AutoSize = True
        Me.LabelFusoEntrega.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFusoEntrega.Location = New System.Drawing.Point(26, 263)
        Me.LabelFusoEntrega.Name = "LabelFusoEntrega"
        Me.LabelFusoEntrega.Size = New System.Drawing.Size(112, 19)
        Me.LabelFusoEntrega.TabIndex = 22
        Me.LabelFusoEntrega.Text = "Fuso Entrega"
        '
        'MaskedTextBoxFusoEntrega
        '
        Me.MaskedTextBoxFusoEntrega.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MaskedTextBoxFusoEntrega.Location = New System.Drawing.Point(277, 260)
        Me.MaskedTextBoxFusoEntrega.Mask = "#90:00"
        Me.MaskedTextBoxFusoEntrega.Name = "MaskedTextBoxFusoEntrega"
        Me.MaskedTextBoxFusoEntrega.Size = New System.Drawing.Size(61, 26)
        Me.MaskedTextBoxFusoEntrega.TabIndex = 23
        '
        'FormComprovanteEntrega
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 414)
        Me.Controls.Add(Me.LabelFusoEntrega)
        Me.Controls.Add(Me.MaskedTextBoxFusoEntrega)
        Me.Controls.Add(Me.TextBoxAnexo)
        Me.Controls.Add(Me.ButtonAnexar)
        Me.Controls.Add(Me.LabeldhEntrega)
        Me.Controls.Add(Me.MaskedTextBoxdhEntrega)
        Me.Controls.Add(Me.TEditLongitude)
        Me.Controls.Add(Me.LabelLongitude)
        Me.Controls.Add(Me.TEditLatitude)
        Me.Controls.Add(Me.LabelLatitude)
        Me.Controls.Add(Me.TextBoxNome)
        Me.Controls.Add(Me.lblMiddleLineTop)
        Me.Controls.Add(Me.LabelNome)
        Me.Controls.Add(Me.TEditDocumento)
        Me.Controls.Add(Me.LabelDocumento)
        Me.Controls.Add(Me.TEditNroNota)
        Me.Controls.Add(Me.LabelNroNota)
        Me.Controls.Add(Me.ComboBoxNroSerie)
        Me.Controls.Add(Me.LabelNroSerie)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormComprovanteEntrega"
        Me.Text = "FormComprovanteEntrega"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ComboBoxNroSerie As System.Windows.Forms.ComboBox
    Friend WithEvents LabelNroSerie As System.Windows.Forms.Label
    Friend WithEvents TEditNroNota As ZenreRa.TEdit
    Friend WithEvents LabelNroNota As System.Windows.Forms.Label
    Friend WithEvents TEditDocumento As ZenreRa.TEdit
    Friend WithEvents LabelDocumento As System.Windows.Forms.Label
    Friend WithEvents LabelNome As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineTop As System.Windows.Forms.Label
    Friend WithEvents TextBoxNome As System.Windows.Forms.TextBox
    Friend WithEvents TEditLatitude As ZenreRa.TEdit
    Friend WithEvents LabelLatitude As System.Windows.Forms.Label
    Friend WithEvents TEditLongitude As ZenreRa.TEdit
    Friend WithEvents LabelLongitude As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxdhEntrega As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabeldhEntrega As System.Windows.Forms.Label
    Friend WithEvents ButtonAnexar As System.Windows.Forms.Button
    Friend WithEvents TextBoxAnexo As System.Windows.Forms.TextBox
    Friend WithEvents LabelFusoEntrega As Label
    Friend WithEvents MaskedTextBoxFusoEntrega As MaskedTextBox
End Class
