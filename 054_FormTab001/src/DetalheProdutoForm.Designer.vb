<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetalheProdutoForm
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
    'Não o modifique usando o editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetalheProdutoForm))
        Me.SairButton = New System.Windows.Forms.Button()
        Me.ConfirmarButton = New System.Windows.Forms.Button()
        Me.DesfazerButton = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ProcurarButton = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelDescricao = New System.Windows.Forms.Label()
        Me.LabelCodigo = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.ObservacaoTextBox1 = New System.Windows.Forms.TextBox()
        Me.DescricaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImprimirButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.CancelarButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'SairButton
        '
        Me.SairButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SairButton.Image = CType(resources.GetObject("SairButton.Image"), System.Drawing.Image)
        Me.SairButton.Location = New System.Drawing.Point(586, 341)
        Me.SairButton.Name = "SairButton"
        Me.SairButton.Size = New System.Drawing.Size(75, 40)
        Me.SairButton.TabIndex = 10
        Me.SairButton.Text = "F9"
        Me.SairButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SairButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SairButton.UseVisualStyleBackColor = True
        '
        'ConfirmarButton
        '
        Me.ConfirmarButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfirmarButton.Image = CType(resources.GetObject("ConfirmarButton.Image"), System.Drawing.Image)
        Me.ConfirmarButton.Location = New System.Drawing.Point(505, 341)
        Me.ConfirmarButton.Name = "ConfirmarButton"
        Me.ConfirmarButton.Size = New System.Drawing.Size(75, 40)
        Me.ConfirmarButton.TabIndex = 7
        Me.ConfirmarButton.Text = "F12"
        Me.ConfirmarButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ConfirmarButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ConfirmarButton.UseVisualStyleBackColor = True
        '
        'DesfazerButton
        '
        Me.DesfazerButton.Enabled = False
        Me.DesfazerButton.Image = CType(resources.GetObject("DesfazerButton.Image"), System.Drawing.Image)
        Me.DesfazerButton.Location = New System.Drawing.Point(262, 341)
        Me.DesfazerButton.Name = "DesfazerButton"
        Me.DesfazerButton.Size = New System.Drawing.Size(75, 40)
        Me.DesfazerButton.TabIndex = 9
        Me.DesfazerButton.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Enabled = False
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(181, 341)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(75, 40)
        Me.ExcluirButton.TabIndex = 6
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(100, 341)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(75, 40)
        Me.F4Button.TabIndex = 5
        Me.F4Button.Text = "F4"
        Me.F4Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'ProcurarButton
        '
        Me.ProcurarButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcurarButton.Image = CType(resources.GetObject("ProcurarButton.Image"), System.Drawing.Image)
        Me.ProcurarButton.Location = New System.Drawing.Point(19, 341)
        Me.ProcurarButton.Name = "ProcurarButton"
        Me.ProcurarButton.Size = New System.Drawing.Size(75, 40)
        Me.ProcurarButton.TabIndex = 4
        Me.ProcurarButton.Text = "F3"
        Me.ProcurarButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ProcurarButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ProcurarButton.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(6, 331)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(672, 2)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "     "
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(4, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(672, 2)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "     "
        '
        'LabelDescricao
        '
        Me.LabelDescricao.AutoSize = True
        Me.LabelDescricao.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelDescricao.Location = New System.Drawing.Point(218, 20)
        Me.LabelDescricao.Name = "LabelDescricao"
        Me.LabelDescricao.Size = New System.Drawing.Size(86, 19)
        Me.LabelDescricao.TabIndex = 17
        Me.LabelDescricao.Text = "Descrição"
        '
        'LabelCodigo
        '
        Me.LabelCodigo.AutoSize = True
        Me.LabelCodigo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelCodigo.Location = New System.Drawing.Point(13, 20)
        Me.LabelCodigo.Name = "LabelCodigo"
        Me.LabelCodigo.Size = New System.Drawing.Size(65, 19)
        Me.LabelCodigo.TabIndex = 16
        Me.LabelCodigo.Text = "Código"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(676, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 380)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "     "
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 380)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "     "
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(672, 2)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "     "
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(4, 384)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(672, 2)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "     "
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodigoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.CodigoTextBox.Location = New System.Drawing.Point(17, 42)
        Me.CodigoTextBox.MaxLength = 14
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(173, 26)
        Me.CodigoTextBox.TabIndex = 1
        '
        'ObservacaoTextBox1
        '
        Me.ObservacaoTextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ObservacaoTextBox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ObservacaoTextBox1.Location = New System.Drawing.Point(58, 149)
        Me.ObservacaoTextBox1.MaxLength = 3000
        Me.ObservacaoTextBox1.Multiline = True
        Me.ObservacaoTextBox1.Name = "ObservacaoTextBox1"
        Me.ObservacaoTextBox1.Size = New System.Drawing.Size(561, 146)
        Me.ObservacaoTextBox1.TabIndex = 3
        Me.ObservacaoTextBox1.Text = vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        '
        'DescricaoTextBox
        '
        Me.DescricaoTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DescricaoTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.DescricaoTextBox.Location = New System.Drawing.Point(222, 42)
        Me.DescricaoTextBox.MaxLength = 100
        Me.DescricaoTextBox.Name = "DescricaoTextBox"
        Me.DescricaoTextBox.Size = New System.Drawing.Size(439, 26)
        Me.DescricaoTextBox.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(277, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 19)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Observações"
        '
        'ImprimirButton
        '
        Me.ImprimirButton.Enabled = False
        Me.ImprimirButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImprimirButton.Image = CType(resources.GetObject("ImprimirButton.Image"), System.Drawing.Image)
        Me.ImprimirButton.Location = New System.Drawing.Point(424, 341)
        Me.ImprimirButton.Name = "ImprimirButton"
        Me.ImprimirButton.Size = New System.Drawing.Size(75, 40)
        Me.ImprimirButton.TabIndex = 8
        Me.ImprimirButton.Text = "F7"
        Me.ImprimirButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ImprimirButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ImprimirButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.Red
        Me.StatusLabel.Location = New System.Drawing.Point(275, 80)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(115, 27)
        Me.StatusLabel.TabIndex = 37
        Me.StatusLabel.Text = "ATIVO"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CancelarButton
        '
        Me.CancelarButton.Enabled = False
        Me.CancelarButton.Image = CType(resources.GetObject("CancelarButton.Image"), System.Drawing.Image)
        Me.CancelarButton.Location = New System.Drawing.Point(343, 341)
        Me.CancelarButton.Name = "CancelarButton"
        Me.CancelarButton.Size = New System.Drawing.Size(75, 40)
        Me.CancelarButton.TabIndex = 38
        Me.CancelarButton.UseVisualStyleBackColor = True
        '
        'DetalheProdutoForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(683, 392)
        Me.Controls.Add(Me.CancelarButton)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ImprimirButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DescricaoTextBox)
        Me.Controls.Add(Me.ObservacaoTextBox1)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SairButton)
        Me.Controls.Add(Me.ConfirmarButton)
        Me.Controls.Add(Me.DesfazerButton)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.ProcurarButton)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LabelDescricao)
        Me.Controls.Add(Me.LabelCodigo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "DetalheProdutoForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalhe de Produto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SairButton As System.Windows.Forms.Button
    Friend WithEvents ConfirmarButton As System.Windows.Forms.Button
    Friend WithEvents DesfazerButton As System.Windows.Forms.Button
    Friend WithEvents ExcluirButton As System.Windows.Forms.Button
    Friend WithEvents F4Button As System.Windows.Forms.Button
    Friend WithEvents ProcurarButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelDescricao As System.Windows.Forms.Label
    Friend WithEvents LabelCodigo As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CodigoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ObservacaoTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ImprimirButton As Button
    Friend WithEvents StatusLabel As Label
    Friend WithEvents CancelarButton As System.Windows.Forms.Button
End Class
