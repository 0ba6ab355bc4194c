<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Formsl001
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Formsl001))
        Me.pesquisaTextBox = New System.Windows.Forms.TextBox()
        Me.NomeLabel = New System.Windows.Forms.Label()
        Me.AtivoRadioButton = New System.Windows.Forms.RadioButton()
        Me.InativoRadioButton = New System.Windows.Forms.RadioButton()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ExclusivoCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'pesquisaTextBox
        '
        Me.pesquisaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pesquisaTextBox.Location = New System.Drawing.Point(11, 41)
        Me.pesquisaTextBox.Name = "pesquisaTextBox"
        Me.pesquisaTextBox.Size = New System.Drawing.Size(408, 26)
        Me.pesquisaTextBox.TabIndex = 0
        '
        'NomeLabel
        '
        Me.NomeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NomeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NomeLabel.Location = New System.Drawing.Point(12, 9)
        Me.NomeLabel.Name = "NomeLabel"
        Me.NomeLabel.Size = New System.Drawing.Size(407, 20)
        Me.NomeLabel.TabIndex = 1
        Me.NomeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AtivoRadioButton
        '
        Me.AtivoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AtivoRadioButton.AutoSize = True
        Me.AtivoRadioButton.Location = New System.Drawing.Point(109, 81)
        Me.AtivoRadioButton.Name = "AtivoRadioButton"
        Me.AtivoRadioButton.Size = New System.Drawing.Size(66, 23)
        Me.AtivoRadioButton.TabIndex = 1
        Me.AtivoRadioButton.TabStop = True
        Me.AtivoRadioButton.Text = "Ativo"
        Me.AtivoRadioButton.UseVisualStyleBackColor = True
        '
        'InativoRadioButton
        '
        Me.InativoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.InativoRadioButton.AutoSize = True
        Me.InativoRadioButton.Location = New System.Drawing.Point(204, 81)
        Me.InativoRadioButton.Name = "InativoRadioButton"
        Me.InativoRadioButton.Size = New System.Drawing.Size(78, 23)
        Me.InativoRadioButton.TabIndex = 2
        Me.InativoRadioButton.TabStop = True
        Me.InativoRadioButton.Text = "Inativo"
        Me.InativoRadioButton.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(12, 76)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 29)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'ExclusivoCheckBox
        '
        Me.ExclusivoCheckBox.AutoSize = True
        Me.ExclusivoCheckBox.Location = New System.Drawing.Point(302, 82)
        Me.ExclusivoCheckBox.Name = "ExclusivoCheckBox"
        Me.ExclusivoCheckBox.Size = New System.Drawing.Size(103, 23)
        Me.ExclusivoCheckBox.TabIndex = 3
        Me.ExclusivoCheckBox.Text = "Exclusivo"
        Me.ExclusivoCheckBox.UseVisualStyleBackColor = True
        Me.ExclusivoCheckBox.Visible = False
        '
        'Formsl001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 116)
        Me.Controls.Add(Me.ExclusivoCheckBox)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.InativoRadioButton)
        Me.Controls.Add(Me.AtivoRadioButton)
        Me.Controls.Add(Me.NomeLabel)
        Me.Controls.Add(Me.pesquisaTextBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(334, 152)
        Me.Name = "Formsl001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AtivoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InativoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents NomeLabel As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ExclusivoCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents pesquisaTextBox As System.Windows.Forms.TextBox

End Class
