<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLdep001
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLdep001))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AtençãoLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SomenteRadioButton = New System.Windows.Forms.RadioButton()
        Me.TodosClienteRadioButton = New System.Windows.Forms.RadioButton()
        Me.TodosRadioButton = New System.Windows.Forms.RadioButton()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(454, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 303)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(454, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 300)
        Me.Label3.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(457, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 300)
        Me.Label4.TabIndex = 3
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(236, 268)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 27)
        Me.F12Button.TabIndex = 57
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F9Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(157, 268)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 27)
        Me.F9Button.TabIndex = 56
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 262)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(454, 2)
        Me.Label5.TabIndex = 58
        '
        'AtençãoLabel
        '
        Me.AtençãoLabel.AutoSize = True
        Me.AtençãoLabel.ForeColor = System.Drawing.Color.Red
        Me.AtençãoLabel.Location = New System.Drawing.Point(192, 16)
        Me.AtençãoLabel.Name = "AtençãoLabel"
        Me.AtençãoLabel.Size = New System.Drawing.Size(72, 19)
        Me.AtençãoLabel.TabIndex = 59
        Me.AtençãoLabel.Text = "Atenção"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(13, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(438, 102)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Essa função excluir definitivamente da base dados todos os dependente(s) excluido" &
    ", desde que não tenha informações de venda(s)."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SomenteRadioButton
        '
        Me.SomenteRadioButton.AutoSize = True
        Me.SomenteRadioButton.Location = New System.Drawing.Point(13, 158)
        Me.SomenteRadioButton.Name = "SomenteRadioButton"
        Me.SomenteRadioButton.Size = New System.Drawing.Size(232, 23)
        Me.SomenteRadioButton.TabIndex = 61
        Me.SomenteRadioButton.TabStop = True
        Me.SomenteRadioButton.Text = "Somente esse Dependente"
        Me.SomenteRadioButton.UseVisualStyleBackColor = True
        '
        'TodosClienteRadioButton
        '
        Me.TodosClienteRadioButton.AutoSize = True
        Me.TodosClienteRadioButton.Location = New System.Drawing.Point(13, 187)
        Me.TodosClienteRadioButton.Name = "TodosClienteRadioButton"
        Me.TodosClienteRadioButton.Size = New System.Drawing.Size(302, 23)
        Me.TodosClienteRadioButton.TabIndex = 62
        Me.TodosClienteRadioButton.TabStop = True
        Me.TodosClienteRadioButton.Text = "Todos os Dependente desse Cliente"
        Me.TodosClienteRadioButton.UseVisualStyleBackColor = True
        '
        'TodosRadioButton
        '
        Me.TodosRadioButton.AutoSize = True
        Me.TodosRadioButton.Location = New System.Drawing.Point(13, 216)
        Me.TodosRadioButton.Name = "TodosRadioButton"
        Me.TodosRadioButton.Size = New System.Drawing.Size(355, 23)
        Me.TodosRadioButton.TabIndex = 63
        Me.TodosRadioButton.TabStop = True
        Me.TodosRadioButton.Text = "Todos os Dependente de todos os Clientes"
        Me.TodosRadioButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'FormLdep001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 308)
        Me.Controls.Add(Me.TodosRadioButton)
        Me.Controls.Add(Me.TodosClienteRadioButton)
        Me.Controls.Add(Me.SomenteRadioButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.AtençãoLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(480, 346)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 346)
        Me.Name = "FormLdep001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Limpeza de Dependente"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Public WithEvents F12Button As Button
    Public WithEvents F9Button As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents AtençãoLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents SomenteRadioButton As RadioButton
    Friend WithEvents TodosClienteRadioButton As RadioButton
    Friend WithEvents TodosRadioButton As RadioButton
    Friend WithEvents Timer1 As Timer
End Class
