<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPesquisa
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
    'Pode ser modificado com o uso do Windows Form Designer.  
    'Não o modifique com o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPesquisa))
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.ClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.FornecedorRadioButton = New System.Windows.Forms.RadioButton()
        Me.LojaRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.Location = New System.Drawing.Point(83, 13)
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(328, 26)
        Me.DescricaoTextBox.TabIndex = 0
        '
        'ClienteRadioButton
        '
        Me.ClienteRadioButton.AutoSize = True
        Me.ClienteRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClienteRadioButton.Location = New System.Drawing.Point(16, 48)
        Me.ClienteRadioButton.Name = "ClienteRadioButton"
        Me.ClienteRadioButton.Size = New System.Drawing.Size(71, 20)
        Me.ClienteRadioButton.TabIndex = 1
        Me.ClienteRadioButton.TabStop = True
        Me.ClienteRadioButton.Text = "Cliente"
        Me.ClienteRadioButton.UseVisualStyleBackColor = True
        '
        'FornecedorRadioButton
        '
        Me.FornecedorRadioButton.AutoSize = True
        Me.FornecedorRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FornecedorRadioButton.Location = New System.Drawing.Point(160, 48)
        Me.FornecedorRadioButton.Name = "FornecedorRadioButton"
        Me.FornecedorRadioButton.Size = New System.Drawing.Size(99, 20)
        Me.FornecedorRadioButton.TabIndex = 2
        Me.FornecedorRadioButton.TabStop = True
        Me.FornecedorRadioButton.Text = "Fornecedor"
        Me.FornecedorRadioButton.UseVisualStyleBackColor = True
        '
        'LojaRadioButton
        '
        Me.LojaRadioButton.AutoSize = True
        Me.LojaRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LojaRadioButton.Location = New System.Drawing.Point(351, 48)
        Me.LojaRadioButton.Name = "LojaRadioButton"
        Me.LojaRadioButton.Size = New System.Drawing.Size(54, 20)
        Me.LojaRadioButton.TabIndex = 3
        Me.LojaRadioButton.TabStop = True
        Me.LojaRadioButton.Text = "Loja"
        Me.LojaRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 19)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Nome"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(415, 2)
        Me.Label2.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(415, 2)
        Me.Label3.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(415, 2)
        Me.Label4.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 107)
        Me.Label5.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(417, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(2, 107)
        Me.Label6.TabIndex = 9
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(127, 79)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 23)
        Me.F9Button.TabIndex = 10
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(220, 79)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 23)
        Me.F12Button.TabIndex = 11
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'FormPesquisa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 117)
        Me.ControlBox = False
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LojaRadioButton)
        Me.Controls.Add(Me.FornecedorRadioButton)
        Me.Controls.Add(Me.ClienteRadioButton)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPesquisa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ClienteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FornecedorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LojaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
End Class
