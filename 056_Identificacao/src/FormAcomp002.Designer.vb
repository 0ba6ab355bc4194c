<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAcomp002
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

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAcomp002))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.InativoRadioButton = New System.Windows.Forms.RadioButton()
        Me.AtivoRadioButton = New System.Windows.Forms.RadioButton()
        Me.pesquisaTextBox = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.DependenteLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(13, 78)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 29)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'InativoRadioButton
        '
        Me.InativoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.InativoRadioButton.AutoSize = True
        Me.InativoRadioButton.Location = New System.Drawing.Point(229, 81)
        Me.InativoRadioButton.Name = "InativoRadioButton"
        Me.InativoRadioButton.Size = New System.Drawing.Size(78, 23)
        Me.InativoRadioButton.TabIndex = 2
        Me.InativoRadioButton.TabStop = True
        Me.InativoRadioButton.Text = "Inativo"
        Me.InativoRadioButton.UseVisualStyleBackColor = True
        '
        'AtivoRadioButton
        '
        Me.AtivoRadioButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AtivoRadioButton.AutoSize = True
        Me.AtivoRadioButton.Location = New System.Drawing.Point(134, 81)
        Me.AtivoRadioButton.Name = "AtivoRadioButton"
        Me.AtivoRadioButton.Size = New System.Drawing.Size(66, 23)
        Me.AtivoRadioButton.TabIndex = 1
        Me.AtivoRadioButton.TabStop = True
        Me.AtivoRadioButton.Text = "Ativo"
        Me.AtivoRadioButton.UseVisualStyleBackColor = True
        '
        'pesquisaTextBox
        '
        Me.pesquisaTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pesquisaTextBox.Location = New System.Drawing.Point(12, 41)
        Me.pesquisaTextBox.Name = "pesquisaTextBox"
        Me.pesquisaTextBox.Size = New System.Drawing.Size(295, 26)
        Me.pesquisaTextBox.TabIndex = 0
        '
        'Timer1
        '
        '
        'DependenteLabel
        '
        Me.DependenteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DependenteLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DependenteLabel.Location = New System.Drawing.Point(13, 9)
        Me.DependenteLabel.Name = "DependenteLabel"
        Me.DependenteLabel.Size = New System.Drawing.Size(294, 20)
        Me.DependenteLabel.TabIndex = 6
        Me.DependenteLabel.Text = "Data ou Loja"
        Me.DependenteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormAcomp002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(318, 116)
        Me.ControlBox = False
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.InativoRadioButton)
        Me.Controls.Add(Me.AtivoRadioButton)
        Me.Controls.Add(Me.pesquisaTextBox)
        Me.Controls.Add(Me.DependenteLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormAcomp002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents InativoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AtivoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents pesquisaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents DependenteLabel As System.Windows.Forms.Label
End Class
