<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfigPBM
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfigPBM))
        Me.PBMComboBox = New System.Windows.Forms.ComboBox()
        Me.TextBox002 = New System.Windows.Forms.TextBox()
        Me.Label002 = New System.Windows.Forms.Label()
        Me.TextBox001 = New System.Windows.Forms.TextBox()
        Me.Label001 = New System.Windows.Forms.Label()
        Me.TextBox005 = New System.Windows.Forms.TextBox()
        Me.Label005 = New System.Windows.Forms.Label()
        Me.TextBox004 = New System.Windows.Forms.TextBox()
        Me.TextBox003 = New System.Windows.Forms.TextBox()
        Me.Label004 = New System.Windows.Forms.Label()
        Me.Label003 = New System.Windows.Forms.Label()
        Me.LabelPBM = New System.Windows.Forms.Label()
        Me.TextBox006 = New System.Windows.Forms.TextBox()
        Me.Label006 = New System.Windows.Forms.Label()
        Me.TextBox007 = New System.Windows.Forms.TextBox()
        Me.Label007 = New System.Windows.Forms.Label()
        Me.TextBox008 = New System.Windows.Forms.TextBox()
        Me.Label008 = New System.Windows.Forms.Label()
        Me.ComboBox001 = New System.Windows.Forms.ComboBox()
        Me.llblValorPadrao = New System.Windows.Forms.LinkLabel()
        Me.llbl001 = New System.Windows.Forms.LinkLabel()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineTop = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PBMComboBox
        '
        Me.PBMComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PBMComboBox.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold)
        Me.PBMComboBox.FormattingEnabled = True
        Me.PBMComboBox.Location = New System.Drawing.Point(85, 19)
        Me.PBMComboBox.Name = "PBMComboBox"
        Me.PBMComboBox.Size = New System.Drawing.Size(321, 24)
        Me.PBMComboBox.TabIndex = 0
        '
        'TextBox002
        '
        Me.TextBox002.Location = New System.Drawing.Point(228, 88)
        Me.TextBox002.MaxLength = 200
        Me.TextBox002.Name = "TextBox002"
        Me.TextBox002.Size = New System.Drawing.Size(217, 20)
        Me.TextBox002.TabIndex = 2
        '
        'Label002
        '
        Me.Label002.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label002.Location = New System.Drawing.Point(26, 89)
        Me.Label002.Name = "Label002"
        Me.Label002.Size = New System.Drawing.Size(192, 17)
        Me.Label002.TabIndex = 15
        Me.Label002.Text = "Arquivo Operadora"
        Me.Label002.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox001
        '
        Me.TextBox001.Location = New System.Drawing.Point(228, 61)
        Me.TextBox001.MaxLength = 200
        Me.TextBox001.Name = "TextBox001"
        Me.TextBox001.Size = New System.Drawing.Size(217, 20)
        Me.TextBox001.TabIndex = 1
        '
        'Label001
        '
        Me.Label001.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label001.Location = New System.Drawing.Point(26, 62)
        Me.Label001.Name = "Label001"
        Me.Label001.Size = New System.Drawing.Size(192, 17)
        Me.Label001.TabIndex = 14
        Me.Label001.Text = "Caminho da Instalação"
        Me.Label001.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox005
        '
        Me.TextBox005.Location = New System.Drawing.Point(228, 169)
        Me.TextBox005.MaxLength = 200
        Me.TextBox005.Name = "TextBox005"
        Me.TextBox005.Size = New System.Drawing.Size(217, 20)
        Me.TextBox005.TabIndex = 5
        '
        'Label005
        '
        Me.Label005.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label005.Location = New System.Drawing.Point(26, 170)
        Me.Label005.Name = "Label005"
        Me.Label005.Size = New System.Drawing.Size(192, 17)
        Me.Label005.TabIndex = 18
        Me.Label005.Text = "Trace - Log"
        Me.Label005.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox004
        '
        Me.TextBox004.Location = New System.Drawing.Point(228, 142)
        Me.TextBox004.MaxLength = 200
        Me.TextBox004.Name = "TextBox004"
        Me.TextBox004.Size = New System.Drawing.Size(217, 20)
        Me.TextBox004.TabIndex = 4
        '
        'TextBox003
        '
        Me.TextBox003.Location = New System.Drawing.Point(228, 115)
        Me.TextBox003.MaxLength = 200
        Me.TextBox003.Name = "TextBox003"
        Me.TextBox003.Size = New System.Drawing.Size(217, 20)
        Me.TextBox003.TabIndex = 3
        '
        'Label004
        '
        Me.Label004.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label004.Location = New System.Drawing.Point(26, 143)
        Me.Label004.Name = "Label004"
        Me.Label004.Size = New System.Drawing.Size(192, 17)
        Me.Label004.TabIndex = 17
        Me.Label004.Text = "Resposta"
        Me.Label004.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label003
        '
        Me.Label003.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label003.Location = New System.Drawing.Point(26, 116)
        Me.Label003.Name = "Label003"
        Me.Label003.Size = New System.Drawing.Size(192, 17)
        Me.Label003.TabIndex = 16
        Me.Label003.Text = "Envio"
        Me.Label003.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPBM
        '
        Me.LabelPBM.AutoSize = True
        Me.LabelPBM.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPBM.Location = New System.Drawing.Point(46, 27)
        Me.LabelPBM.Name = "LabelPBM"
        Me.LabelPBM.Size = New System.Drawing.Size(33, 15)
        Me.LabelPBM.TabIndex = 13
        Me.LabelPBM.Text = "PBM"
        Me.LabelPBM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox006
        '
        Me.TextBox006.Location = New System.Drawing.Point(228, 196)
        Me.TextBox006.MaxLength = 200
        Me.TextBox006.Name = "TextBox006"
        Me.TextBox006.Size = New System.Drawing.Size(217, 20)
        Me.TextBox006.TabIndex = 6
        '
        'Label006
        '
        Me.Label006.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label006.Location = New System.Drawing.Point(26, 197)
        Me.Label006.Name = "Label006"
        Me.Label006.Size = New System.Drawing.Size(192, 17)
        Me.Label006.TabIndex = 19
        Me.Label006.Text = "Trace - Log"
        Me.Label006.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox007
        '
        Me.TextBox007.Location = New System.Drawing.Point(228, 224)
        Me.TextBox007.MaxLength = 200
        Me.TextBox007.Name = "TextBox007"
        Me.TextBox007.Size = New System.Drawing.Size(217, 20)
        Me.TextBox007.TabIndex = 7
        '
        'Label007
        '
        Me.Label007.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label007.Location = New System.Drawing.Point(26, 225)
        Me.Label007.Name = "Label007"
        Me.Label007.Size = New System.Drawing.Size(192, 17)
        Me.Label007.TabIndex = 20
        Me.Label007.Text = "Trace - Log"
        Me.Label007.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox008
        '
        Me.TextBox008.Location = New System.Drawing.Point(228, 251)
        Me.TextBox008.MaxLength = 200
        Me.TextBox008.Name = "TextBox008"
        Me.TextBox008.Size = New System.Drawing.Size(217, 20)
        Me.TextBox008.TabIndex = 8
        '
        'Label008
        '
        Me.Label008.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label008.Location = New System.Drawing.Point(26, 252)
        Me.Label008.Name = "Label008"
        Me.Label008.Size = New System.Drawing.Size(192, 17)
        Me.Label008.TabIndex = 21
        Me.Label008.Text = "Trace - Log"
        Me.Label008.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox001
        '
        Me.ComboBox001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox001.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBox001.FormattingEnabled = True
        Me.ComboBox001.Location = New System.Drawing.Point(228, 113)
        Me.ComboBox001.Name = "ComboBox001"
        Me.ComboBox001.Size = New System.Drawing.Size(217, 24)
        Me.ComboBox001.TabIndex = 3
        '
        'llblValorPadrao
        '
        Me.llblValorPadrao.AutoSize = True
        Me.llblValorPadrao.Location = New System.Drawing.Point(26, 316)
        Me.llblValorPadrao.Name = "llblValorPadrao"
        Me.llblValorPadrao.Size = New System.Drawing.Size(68, 13)
        Me.llblValorPadrao.TabIndex = 10
        Me.llblValorPadrao.TabStop = True
        Me.llblValorPadrao.Text = "Valor Padrão"
        '
        'llbl001
        '
        Me.llbl001.Location = New System.Drawing.Point(228, 276)
        Me.llbl001.Name = "llbl001"
        Me.llbl001.Size = New System.Drawing.Size(217, 17)
        Me.llbl001.TabIndex = 9
        Me.llbl001.TabStop = True
        Me.llbl001.Text = "[llbl001]"
        Me.llbl001.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(244, 308)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 12
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(152, 308)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'lblTopLine
        '
        Me.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopLine.Location = New System.Drawing.Point(13, 10)
        Me.lblTopLine.Name = "lblTopLine"
        Me.lblTopLine.Size = New System.Drawing.Size(443, 2)
        Me.lblTopLine.TabIndex = 22
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(13, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 339)
        Me.lblLeftLine.TabIndex = 23
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(455, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 339)
        Me.lblRightLine.TabIndex = 24
        '
        'lblMiddleLineTop
        '
        Me.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineTop.Location = New System.Drawing.Point(14, 52)
        Me.lblMiddleLineTop.Name = "lblMiddleLineTop"
        Me.lblMiddleLineTop.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineTop.TabIndex = 25
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(13, 296)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineBottom.TabIndex = 26
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(14, 347)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(443, 2)
        Me.lblBottomLine.TabIndex = 27
        '
        'FormConfigPBM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 359)
        Me.Controls.Add(Me.lblMiddleLineTop)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.llbl001)
        Me.Controls.Add(Me.llblValorPadrao)
        Me.Controls.Add(Me.ComboBox001)
        Me.Controls.Add(Me.TextBox008)
        Me.Controls.Add(Me.Label008)
        Me.Controls.Add(Me.TextBox007)
        Me.Controls.Add(Me.Label007)
        Me.Controls.Add(Me.TextBox006)
        Me.Controls.Add(Me.Label006)
        Me.Controls.Add(Me.LabelPBM)
        Me.Controls.Add(Me.TextBox002)
        Me.Controls.Add(Me.Label002)
        Me.Controls.Add(Me.TextBox001)
        Me.Controls.Add(Me.Label001)
        Me.Controls.Add(Me.TextBox005)
        Me.Controls.Add(Me.Label005)
        Me.Controls.Add(Me.TextBox004)
        Me.Controls.Add(Me.TextBox003)
        Me.Controls.Add(Me.Label004)
        Me.Controls.Add(Me.Label003)
        Me.Controls.Add(Me.PBMComboBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormConfigPBM"
        Me.Text = "FormConfigPBM"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents PBMComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox002 As System.Windows.Forms.TextBox
    Friend WithEvents Label002 As System.Windows.Forms.Label
    Friend WithEvents TextBox001 As System.Windows.Forms.TextBox
    Friend WithEvents Label001 As System.Windows.Forms.Label
    Friend WithEvents TextBox005 As System.Windows.Forms.TextBox
    Friend WithEvents Label005 As System.Windows.Forms.Label
    Friend WithEvents TextBox004 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox003 As System.Windows.Forms.TextBox
    Friend WithEvents Label004 As System.Windows.Forms.Label
    Friend WithEvents Label003 As System.Windows.Forms.Label
    Friend WithEvents LabelPBM As System.Windows.Forms.Label
    Friend WithEvents TextBox006 As System.Windows.Forms.TextBox
    Friend WithEvents Label006 As System.Windows.Forms.Label
    Friend WithEvents TextBox007 As System.Windows.Forms.TextBox
    Friend WithEvents Label007 As System.Windows.Forms.Label
    Friend WithEvents TextBox008 As System.Windows.Forms.TextBox
    Friend WithEvents Label008 As System.Windows.Forms.Label
    Friend WithEvents ComboBox001 As System.Windows.Forms.ComboBox
    Friend WithEvents llblValorPadrao As System.Windows.Forms.LinkLabel
    Friend WithEvents llbl001 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineTop As System.Windows.Forms.Label
End Class
