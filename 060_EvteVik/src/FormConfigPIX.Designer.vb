<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfigPIX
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfigPIX))
        Me.TextBoxNomeConta = New System.Windows.Forms.TextBox()
        Me.LabelNomeConta = New System.Windows.Forms.Label()
        Me.TextBoxChave = New System.Windows.Forms.TextBox()
        Me.LabelChave = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.lblTopLine = New System.Windows.Forms.Label()
        Me.lblLeftLine = New System.Windows.Forms.Label()
        Me.lblRightLine = New System.Windows.Forms.Label()
        Me.lblMiddleLineBottom = New System.Windows.Forms.Label()
        Me.lblBottomLine = New System.Windows.Forms.Label()
        Me.TextBoxCidadeConta = New System.Windows.Forms.TextBox()
        Me.LabelCidadeConta = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBoxNomeConta
        '
        Me.TextBoxNomeConta.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxNomeConta.Location = New System.Drawing.Point(228, 54)
        Me.TextBoxNomeConta.MaxLength = 200
        Me.TextBoxNomeConta.Name = "TextBoxNomeConta"
        Me.TextBoxNomeConta.Size = New System.Drawing.Size(217, 23)
        Me.TextBoxNomeConta.TabIndex = 3
        '
        'LabelNomeConta
        '
        Me.LabelNomeConta.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelNomeConta.Location = New System.Drawing.Point(26, 57)
        Me.LabelNomeConta.Name = "LabelNomeConta"
        Me.LabelNomeConta.Size = New System.Drawing.Size(192, 17)
        Me.LabelNomeConta.TabIndex = 2
        Me.LabelNomeConta.Text = "Nome (Conta)"
        Me.LabelNomeConta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxChave
        '
        Me.TextBoxChave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxChave.Location = New System.Drawing.Point(228, 22)
        Me.TextBoxChave.MaxLength = 200
        Me.TextBoxChave.Name = "TextBoxChave"
        Me.TextBoxChave.Size = New System.Drawing.Size(217, 23)
        Me.TextBoxChave.TabIndex = 1
        '
        'LabelChave
        '
        Me.LabelChave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelChave.Location = New System.Drawing.Point(26, 25)
        Me.LabelChave.Name = "LabelChave"
        Me.LabelChave.Size = New System.Drawing.Size(192, 17)
        Me.LabelChave.TabIndex = 0
        Me.LabelChave.Text = "Chave"
        Me.LabelChave.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(244, 135)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(152, 135)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 6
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
        Me.lblTopLine.TabIndex = 8
        '
        'lblLeftLine
        '
        Me.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLeftLine.Location = New System.Drawing.Point(13, 10)
        Me.lblLeftLine.Name = "lblLeftLine"
        Me.lblLeftLine.Size = New System.Drawing.Size(2, 166)
        Me.lblLeftLine.TabIndex = 9
        '
        'lblRightLine
        '
        Me.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRightLine.Location = New System.Drawing.Point(455, 10)
        Me.lblRightLine.Name = "lblRightLine"
        Me.lblRightLine.Size = New System.Drawing.Size(2, 166)
        Me.lblRightLine.TabIndex = 9
        '
        'lblMiddleLineBottom
        '
        Me.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMiddleLineBottom.Location = New System.Drawing.Point(13, 127)
        Me.lblMiddleLineBottom.Name = "lblMiddleLineBottom"
        Me.lblMiddleLineBottom.Size = New System.Drawing.Size(443, 2)
        Me.lblMiddleLineBottom.TabIndex = 10
        '
        'lblBottomLine
        '
        Me.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBottomLine.Location = New System.Drawing.Point(14, 174)
        Me.lblBottomLine.Name = "lblBottomLine"
        Me.lblBottomLine.Size = New System.Drawing.Size(443, 2)
        Me.lblBottomLine.TabIndex = 11
        '
        'TextBoxCidadeConta
        '
        Me.TextBoxCidadeConta.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxCidadeConta.Location = New System.Drawing.Point(228, 87)
        Me.TextBoxCidadeConta.MaxLength = 200
        Me.TextBoxCidadeConta.Name = "TextBoxCidadeConta"
        Me.TextBoxCidadeConta.Size = New System.Drawing.Size(217, 23)
        Me.TextBoxCidadeConta.TabIndex = 5
        '
        'LabelCidadeConta
        '
        Me.LabelCidadeConta.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelCidadeConta.Location = New System.Drawing.Point(26, 90)
        Me.LabelCidadeConta.Name = "LabelCidadeConta"
        Me.LabelCidadeConta.Size = New System.Drawing.Size(192, 17)
        Me.LabelCidadeConta.TabIndex = 4
        Me.LabelCidadeConta.Text = "Cidade (Conta)"
        Me.LabelCidadeConta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfigPIX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 193)
        Me.Controls.Add(Me.TextBoxCidadeConta)
        Me.Controls.Add(Me.LabelCidadeConta)
        Me.Controls.Add(Me.lblMiddleLineBottom)
        Me.Controls.Add(Me.lblBottomLine)
        Me.Controls.Add(Me.lblTopLine)
        Me.Controls.Add(Me.lblRightLine)
        Me.Controls.Add(Me.lblLeftLine)
        Me.Controls.Add(Me.TextBoxNomeConta)
        Me.Controls.Add(Me.LabelNomeConta)
        Me.Controls.Add(Me.TextBoxChave)
        Me.Controls.Add(Me.LabelChave)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Name = "FormConfigPIX"
        Me.Text = "FormConfigPIX"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents F12Button As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents TextBoxNomeConta As TextBox
    Friend WithEvents LabelNomeConta As Label
    Friend WithEvents TextBoxChave As TextBox
    Friend WithEvents LabelChave As Label
    Friend WithEvents lblMiddleLineBottom As Label
    Friend WithEvents lblBottomLine As Label
    Friend WithEvents lblTopLine As Label
    Friend WithEvents lblRightLine As Label
    Friend WithEvents lblLeftLine As Label
    Friend WithEvents TextBoxCidadeConta As TextBox
    Friend WithEvents LabelCidadeConta As Label
End Class
