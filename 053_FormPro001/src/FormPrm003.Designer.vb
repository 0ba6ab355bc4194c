<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrm003
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrm003))
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F4Button = New System.Windows.Forms.Button()
        Me.ExcluirButton = New System.Windows.Forms.Button()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.PromocaoLabel = New System.Windows.Forms.Label()
        Me.TabelaTextBox = New System.Windows.Forms.TextBox()
        Me.TabelaLabel = New System.Windows.Forms.Label()
        Me.PrecoTextBox = New System.Windows.Forms.TextBox()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DescontoLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F12Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(303, 151)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(65, 34)
        Me.F12Button.TabIndex = 27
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
        Me.F9Button.Location = New System.Drawing.Point(234, 151)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(65, 34)
        Me.F9Button.TabIndex = 26
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F4Button
        '
        Me.F4Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F4Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F4Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F4Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F4Button.Image = CType(resources.GetObject("F4Button.Image"), System.Drawing.Image)
        Me.F4Button.Location = New System.Drawing.Point(165, 151)
        Me.F4Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F4Button.Name = "F4Button"
        Me.F4Button.Size = New System.Drawing.Size(65, 34)
        Me.F4Button.TabIndex = 24
        Me.F4Button.Text = "F4"
        Me.F4Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F4Button.UseVisualStyleBackColor = True
        '
        'ExcluirButton
        '
        Me.ExcluirButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ExcluirButton.BackgroundImage = CType(resources.GetObject("ExcluirButton.BackgroundImage"), System.Drawing.Image)
        Me.ExcluirButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ExcluirButton.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ExcluirButton.Image = CType(resources.GetObject("ExcluirButton.Image"), System.Drawing.Image)
        Me.ExcluirButton.Location = New System.Drawing.Point(27, 151)
        Me.ExcluirButton.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.ExcluirButton.Name = "ExcluirButton"
        Me.ExcluirButton.Size = New System.Drawing.Size(65, 34)
        Me.ExcluirButton.TabIndex = 19
        Me.ExcluirButton.UseVisualStyleBackColor = True
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F3Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.F3Button.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.F3Button.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.F3Button.Image = CType(resources.GetObject("F3Button.Image"), System.Drawing.Image)
        Me.F3Button.Location = New System.Drawing.Point(96, 151)
        Me.F3Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(65, 34)
        Me.F3Button.TabIndex = 22
        Me.F3Button.Text = "F3"
        Me.F3Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.StatusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusLabel.ForeColor = System.Drawing.Color.Red
        Me.StatusLabel.Location = New System.Drawing.Point(143, 118)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(110, 22)
        Me.StatusLabel.TabIndex = 30
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PromocaoLabel
        '
        Me.PromocaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PromocaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PromocaoLabel.ForeColor = System.Drawing.Color.Red
        Me.PromocaoLabel.Location = New System.Drawing.Point(12, 86)
        Me.PromocaoLabel.Name = "PromocaoLabel"
        Me.PromocaoLabel.Size = New System.Drawing.Size(369, 26)
        Me.PromocaoLabel.TabIndex = 29
        Me.PromocaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabelaTextBox
        '
        Me.TabelaTextBox.Location = New System.Drawing.Point(80, 33)
        Me.TabelaTextBox.Name = "TabelaTextBox"
        Me.TabelaTextBox.Size = New System.Drawing.Size(77, 26)
        Me.TabelaTextBox.TabIndex = 13
        '
        'TabelaLabel
        '
        Me.TabelaLabel.AutoSize = True
        Me.TabelaLabel.Location = New System.Drawing.Point(14, 37)
        Me.TabelaLabel.Name = "TabelaLabel"
        Me.TabelaLabel.Size = New System.Drawing.Size(59, 19)
        Me.TabelaLabel.TabIndex = 28
        Me.TabelaLabel.Text = "Tabela"
        '
        'PrecoTextBox
        '
        Me.PrecoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrecoTextBox.Location = New System.Drawing.Point(282, 55)
        Me.PrecoTextBox.Name = "PrecoTextBox"
        Me.PrecoTextBox.Size = New System.Drawing.Size(100, 26)
        Me.PrecoTextBox.TabIndex = 18
        Me.PrecoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescontoTextBox
        '
        Me.DescontoTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescontoTextBox.Location = New System.Drawing.Point(283, 23)
        Me.DescontoTextBox.Name = "DescontoTextBox"
        Me.DescontoTextBox.Size = New System.Drawing.Size(100, 26)
        Me.DescontoTextBox.TabIndex = 15
        Me.DescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(178, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 19)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Preço Final"
        '
        'DescontoLabel
        '
        Me.DescontoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescontoLabel.AutoSize = True
        Me.DescontoLabel.Location = New System.Drawing.Point(178, 26)
        Me.DescontoLabel.Name = "DescontoLabel"
        Me.DescontoLabel.Size = New System.Drawing.Size(83, 19)
        Me.DescontoLabel.TabIndex = 23
        Me.DescontoLabel.Text = "Desconto"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(387, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 189)
        Me.Label5.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 189)
        Me.Label4.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(383, 2)
        Me.Label3.TabIndex = 17
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 193)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(384, 2)
        Me.Label2.TabIndex = 16
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(384, 2)
        Me.Label1.TabIndex = 14
        '
        'FormPrm003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F4Button)
        Me.Controls.Add(Me.ExcluirButton)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.PromocaoLabel)
        Me.Controls.Add(Me.TabelaTextBox)
        Me.Controls.Add(Me.TabelaLabel)
        Me.Controls.Add(Me.PrecoTextBox)
        Me.Controls.Add(Me.DescontoTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DescontoLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormPrm003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Promoção"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Public WithEvents F4Button As System.Windows.Forms.Button
    Public WithEvents ExcluirButton As System.Windows.Forms.Button
    Public WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents PromocaoLabel As System.Windows.Forms.Label
    Friend WithEvents TabelaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabelaLabel As System.Windows.Forms.Label
    Friend WithEvents PrecoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescontoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DescontoLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
