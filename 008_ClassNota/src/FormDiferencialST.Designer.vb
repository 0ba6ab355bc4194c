<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDiferencialST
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDiferencialST))
        Me.LabelpICMSIntra = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.EditpICMSIntra = New ZenreRa.TEdit(Me.components)
        Me.EditpFECP = New ZenreRa.TEdit(Me.components)
        Me.LabelpFECP = New System.Windows.Forms.Label()
        Me.ButtonProdutos = New System.Windows.Forms.Button()
        Me.LabelCFOP = New System.Windows.Forms.Label()
        Me.TEditCFOP = New ZenreRa.TEdit(Me.components)
        Me.SuspendLayout()
        '
        'LabelpICMSIntra
        '
        Me.LabelpICMSIntra.AutoSize = True
        Me.LabelpICMSIntra.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelpICMSIntra.Location = New System.Drawing.Point(18, 22)
        Me.LabelpICMSIntra.Name = "LabelpICMSIntra"
        Me.LabelpICMSIntra.Size = New System.Drawing.Size(85, 15)
        Me.LabelpICMSIntra.TabIndex = 0
        Me.LabelpICMSIntra.Text = "ICMS Intra (%)"
        Me.LabelpICMSIntra.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(151, 158)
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
        Me.F9Button.Location = New System.Drawing.Point(59, 158)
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
        Me.lblTopLine.Size = New System.Drawing.Size(259, 2)
        Me.lblTopLine.TabIndex = 12
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(13, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 191)
        Me.lblLeftLine.TabIndex = 13
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(270, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 191)
        Me.lblRightLine.TabIndex = 9
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(13, 148)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(259, 2)
        Me.lblMiddleLineBottom.TabIndex = 10
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(14, 199)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(259, 2)
        Me.lblBottomLine.TabIndex = 11
        '
        'EditpICMSIntra
        '
        Me.EditpICMSIntra.Decimais = 2
        Me.EditpICMSIntra.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditpICMSIntra.InputType = ZenreRa.TEdit._ITipo.tFloat
        Me.EditpICMSIntra.Location = New System.Drawing.Point(169, 18)
        Me.EditpICMSIntra.MaxLength = 7
        Me.EditpICMSIntra.Name = "EditpICMSIntra"
        Me.EditpICMSIntra.Negativo = False
        Me.EditpICMSIntra.Size = New System.Drawing.Size(96, 23)
        Me.EditpICMSIntra.TabIndex = 1
        Me.EditpICMSIntra.Text = "0,00"
        Me.EditpICMSIntra.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EditpFECP
        '
        Me.EditpFECP.Decimais = 2
        Me.EditpFECP.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditpFECP.InputType = ZenreRa.TEdit._ITipo.tFloat
        Me.EditpFECP.Location = New System.Drawing.Point(169, 51)
        Me.EditpFECP.MaxLength = 7
        Me.EditpFECP.Name = "EditpFECP"
        Me.EditpFECP.Negativo = False
        Me.EditpFECP.Size = New System.Drawing.Size(96, 23)
        Me.EditpFECP.TabIndex = 3
        Me.EditpFECP.Text = "0,00"
        Me.EditpFECP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelpFECP
        '
        Me.LabelpFECP.AutoSize = True
        Me.LabelpFECP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelpFECP.Location = New System.Drawing.Point(18, 55)
        Me.LabelpFECP.Name = "LabelpFECP"
        Me.LabelpFECP.Size = New System.Drawing.Size(56, 15)
        Me.LabelpFECP.TabIndex = 2
        Me.LabelpFECP.Text = "FECP (%)"
        Me.LabelpFECP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonProdutos
        '
        Me.ButtonProdutos.Location = New System.Drawing.Point(193, 122)
        Me.ButtonProdutos.Name = "ButtonProdutos"
        Me.ButtonProdutos.Size = New System.Drawing.Size(72, 23)
        Me.ButtonProdutos.TabIndex = 6
        Me.ButtonProdutos.Text = "&Produtos"
        Me.ButtonProdutos.UseVisualStyleBackColor = True
        '
        'LabelCFOP
        '
        Me.LabelCFOP.AutoSize = True
        Me.LabelCFOP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCFOP.Location = New System.Drawing.Point(18, 89)
        Me.LabelCFOP.Name = "LabelCFOP"
        Me.LabelCFOP.Size = New System.Drawing.Size(38, 15)
        Me.LabelCFOP.TabIndex = 4
        Me.LabelCFOP.Text = "CFOP"
        Me.LabelCFOP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TEditCFOP
        '
        Me.TEditCFOP.Decimais = 0
        Me.TEditCFOP.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TEditCFOP.InputType = ZenreRa.TEdit._ITipo.tInteger
        Me.TEditCFOP.Location = New System.Drawing.Point(227, 85)
        Me.TEditCFOP.MaxLength = 4
        Me.TEditCFOP.Name = "TEditCFOP"
        Me.TEditCFOP.Negativo = False
        Me.TEditCFOP.Size = New System.Drawing.Size(38, 23)
        Me.TEditCFOP.TabIndex = 5
        Me.TEditCFOP.Text = "6404"
        '
        'FormDiferencialST
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 214)
        Me.Controls.Add(Me.TEditCFOP)
        Me.Controls.Add(Me.LabelCFOP)
        Me.Controls.Add(Me.ButtonProdutos)
        Me.Controls.Add(Me.EditpFECP)
        Me.Controls.Add(Me.LabelpFECP)
        Me.Controls.Add(Me.EditpICMSIntra)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.LabelpICMSIntra)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormDiferencialST"
        Me.Text = "FormDiferencialST"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents LabelpICMSIntra As System.Windows.Forms.Label
    Friend WithEvents lblMiddleLineBottom As System.Windows.Forms.Label
    Friend WithEvents lblBottomLine As System.Windows.Forms.Label
    Friend WithEvents lblTopLine As System.Windows.Forms.Label
    Friend WithEvents lblRightLine As System.Windows.Forms.Label
    Friend WithEvents lblLeftLine As System.Windows.Forms.Label
    Friend WithEvents EditpICMSIntra As ZenreRa.TEdit
    Friend WithEvents EditpFECP As ZenreRa.TEdit
    Friend WithEvents LabelpFECP As System.Windows.Forms.Label
    Friend WithEvents ButtonProdutos As System.Windows.Forms.Button
    Friend WithEvents LabelCFOP As System.Windows.Forms.Label
    Friend WithEvents TEditCFOP As ZenreRa.TEdit
End Class
