<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormICMSDeson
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormICMSDeson))
        Me.ComboBoxmotDeson = New System.Windows.Forms.ComboBox()
        Me.LabelMensagemFiscal = New System.Windows.Forms.Label()
        Me.LabelpICMSDeson = New System.Windows.Forms.Label()
        Me.LabelmotDeson = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.EditpICMSDeson = New ZenreRa.TEdit(Me.components)
        Me.ComboBoxMensagemFiscal = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ComboBoxmotDeson
        '
        Me.ComboBoxmotDeson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxmotDeson.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxmotDeson.FormattingEnabled = True
        Me.ComboBoxmotDeson.Location = New System.Drawing.Point(29, 40)
        Me.ComboBoxmotDeson.Name = "ComboBoxmotDeson"
        Me.ComboBoxmotDeson.Size = New System.Drawing.Size(290, 24)
        Me.ComboBoxmotDeson.TabIndex = 2
        '
        'LabelMensagemFiscal
        '
        Me.LabelMensagemFiscal.AutoSize = True
        Me.LabelMensagemFiscal.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMensagemFiscal.Location = New System.Drawing.Point(26, 76)
        Me.LabelMensagemFiscal.Name = "LabelMensagemFiscal"
        Me.LabelMensagemFiscal.Size = New System.Drawing.Size(106, 15)
        Me.LabelMensagemFiscal.TabIndex = 5
        Me.LabelMensagemFiscal.Text = "Mensagem Fiscal"
        Me.LabelMensagemFiscal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelpICMSDeson
        '
        Me.LabelpICMSDeson.AutoSize = True
        Me.LabelpICMSDeson.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelpICMSDeson.Location = New System.Drawing.Point(346, 22)
        Me.LabelpICMSDeson.Name = "LabelpICMSDeson"
        Me.LabelpICMSDeson.Size = New System.Drawing.Size(99, 15)
        Me.LabelpICMSDeson.TabIndex = 3
        Me.LabelpICMSDeson.Text = "pICMSDeson (%)"
        Me.LabelpICMSDeson.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelmotDeson
        '
        Me.LabelmotDeson.AutoSize = True
        Me.LabelmotDeson.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelmotDeson.Location = New System.Drawing.Point(26, 22)
        Me.LabelmotDeson.Name = "LabelmotDeson"
        Me.LabelmotDeson.Size = New System.Drawing.Size(123, 15)
        Me.LabelmotDeson.TabIndex = 1
        Me.LabelmotDeson.Text = "Motivo Desoneração"
        Me.LabelmotDeson.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(244, 158)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 8
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(152, 158)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 7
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
        Me.lblTopLine.TabIndex = 12
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(13, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 191)
        Me.lblLeftLine.TabIndex = 23
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(455, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 191)
        Me.lblRightLine.TabIndex = 9
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(13, 148)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineBottom.TabIndex = 10
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(14, 199)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(443, 2)
        Me.lblBottomLine.TabIndex = 11
        '
        'EditpICMSDeson
        '
        Me.EditpICMSDeson.Decimais = 2
        Me.EditpICMSDeson.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditpICMSDeson.InputType = ZenreRa.TEdit._ITipo.Porcentagem
        Me.EditpICMSDeson.Location = New System.Drawing.Point(349, 41)
        Me.EditpICMSDeson.MaxLength = 7
        Me.EditpICMSDeson.Name = "EditpICMSDeson"
        Me.EditpICMSDeson.Negativo = False
        Me.EditpICMSDeson.Size = New System.Drawing.Size(96, 23)
        Me.EditpICMSDeson.TabIndex = 4
        Me.EditpICMSDeson.Text = "0,00"
        Me.EditpICMSDeson.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ComboBoxMensagemFiscal
        '
        Me.ComboBoxMensagemFiscal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMensagemFiscal.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ComboBoxMensagemFiscal.FormattingEnabled = True
        Me.ComboBoxMensagemFiscal.Location = New System.Drawing.Point(29, 96)
        Me.ComboBoxMensagemFiscal.Name = "ComboBoxMensagemFiscal"
        Me.ComboBoxMensagemFiscal.Size = New System.Drawing.Size(416, 24)
        Me.ComboBoxMensagemFiscal.TabIndex = 6
        '
        'FormICMSDeson
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 213)
        Me.Controls.Add(Me.ComboBoxMensagemFiscal)
        Me.Controls.Add(Me.EditpICMSDeson)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.LabelmotDeson)
        Me.Controls.Add(Me.LabelMensagemFiscal)
        Me.Controls.Add(Me.LabelpICMSDeson)
        Me.Controls.Add(Me.ComboBoxmotDeson)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormICMSDeson"
        Me.Text = "FormICMSDeson"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents ComboBoxmotDeson As ComboBox
    Friend WithEvents LabelMensagemFiscal As Label
    Friend WithEvents LabelpICMSDeson As Label
    Friend WithEvents LabelmotDeson As Label
    Friend WithEvents lblMiddleLineBottom As Label
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents EditpICMSDeson As ZenreRa.TEdit
    Friend WithEvents ComboBoxMensagemFiscal As ComboBox
End Class
