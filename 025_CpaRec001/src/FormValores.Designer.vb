<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormValores
    Inherits System.Windows.Forms.Form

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

    'Designer exige-o
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: A rotina abaixo é exigida pelo Windows Form Designer
    'Pode ser modificada usando o Windows Form Designer.  
    'Não a modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormValores))
        Me.Label221 = New System.Windows.Forms.Label()
        Me.UnitarioTextBox = New System.Windows.Forms.TextBox()
        Me.Label220 = New System.Windows.Forms.Label()
        Me.VendaTextBox = New System.Windows.Forms.TextBox()
        Me.Label219 = New System.Windows.Forms.Label()
        Me.MargemTextBox = New System.Windows.Forms.TextBox()
        Me.Label218 = New System.Windows.Forms.Label()
        Me.EmbalagemTextBox = New System.Windows.Forms.TextBox()
        Me.Label217 = New System.Windows.Forms.Label()
        Me.CompraTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RecebidoTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescontoTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.ProdutoLabel = New System.Windows.Forms.Label()
        Me.CadastroButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label221
        '
        Me.Label221.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label221.Location = New System.Drawing.Point(180, 36)
        Me.Label221.Name = "Label221"
        Me.Label221.Size = New System.Drawing.Size(107, 22)
        Me.Label221.TabIndex = 315
        Me.Label221.Text = "Unitário"
        Me.Label221.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UnitarioTextBox
        '
        Me.UnitarioTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitarioTextBox.Location = New System.Drawing.Point(180, 61)
        Me.UnitarioTextBox.Name = "UnitarioTextBox"
        Me.UnitarioTextBox.Size = New System.Drawing.Size(107, 22)
        Me.UnitarioTextBox.TabIndex = 1
        Me.UnitarioTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label220
        '
        Me.Label220.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label220.Location = New System.Drawing.Point(357, 114)
        Me.Label220.Name = "Label220"
        Me.Label220.Size = New System.Drawing.Size(90, 22)
        Me.Label220.TabIndex = 313
        Me.Label220.Text = "Preço Venda"
        Me.Label220.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VendaTextBox
        '
        Me.VendaTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VendaTextBox.Location = New System.Drawing.Point(360, 139)
        Me.VendaTextBox.Name = "VendaTextBox"
        Me.VendaTextBox.Size = New System.Drawing.Size(90, 22)
        Me.VendaTextBox.TabIndex = 6
        Me.VendaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label219
        '
        Me.Label219.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label219.Location = New System.Drawing.Point(252, 114)
        Me.Label219.Name = "Label219"
        Me.Label219.Size = New System.Drawing.Size(82, 22)
        Me.Label219.TabIndex = 312
        Me.Label219.Text = "Margem"
        Me.Label219.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MargemTextBox
        '
        Me.MargemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MargemTextBox.Location = New System.Drawing.Point(252, 139)
        Me.MargemTextBox.MaxLength = 6
        Me.MargemTextBox.Name = "MargemTextBox"
        Me.MargemTextBox.Size = New System.Drawing.Size(82, 22)
        Me.MargemTextBox.TabIndex = 5
        Me.MargemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label218
        '
        Me.Label218.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label218.Location = New System.Drawing.Point(141, 114)
        Me.Label218.Name = "Label218"
        Me.Label218.Size = New System.Drawing.Size(85, 22)
        Me.Label218.TabIndex = 311
        Me.Label218.Text = "Embalagem"
        Me.Label218.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EmbalagemTextBox
        '
        Me.EmbalagemTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmbalagemTextBox.Location = New System.Drawing.Point(144, 139)
        Me.EmbalagemTextBox.Name = "EmbalagemTextBox"
        Me.EmbalagemTextBox.Size = New System.Drawing.Size(84, 22)
        Me.EmbalagemTextBox.TabIndex = 4
        Me.EmbalagemTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label217
        '
        Me.Label217.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label217.Location = New System.Drawing.Point(16, 116)
        Me.Label217.Name = "Label217"
        Me.Label217.Size = New System.Drawing.Size(95, 22)
        Me.Label217.TabIndex = 310
        Me.Label217.Text = "Preço Compra"
        Me.Label217.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CompraTextBox
        '
        Me.CompraTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompraTextBox.Location = New System.Drawing.Point(15, 139)
        Me.CompraTextBox.Name = "CompraTextBox"
        Me.CompraTextBox.Size = New System.Drawing.Size(107, 22)
        Me.CompraTextBox.TabIndex = 3
        Me.CompraTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 22)
        Me.Label1.TabIndex = 317
        Me.Label1.Text = "Recebido"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RecebidoTextBox
        '
        Me.RecebidoTextBox.Enabled = False
        Me.RecebidoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RecebidoTextBox.Location = New System.Drawing.Point(15, 61)
        Me.RecebidoTextBox.Name = "RecebidoTextBox"
        Me.RecebidoTextBox.Size = New System.Drawing.Size(107, 22)
        Me.RecebidoTextBox.TabIndex = 0
        Me.RecebidoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(337, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 22)
        Me.Label2.TabIndex = 319
        Me.Label2.Text = "Desconto"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DescontoTextBox
        '
        Me.DescontoTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescontoTextBox.Location = New System.Drawing.Point(340, 61)
        Me.DescontoTextBox.Name = "DescontoTextBox"
        Me.DescontoTextBox.Size = New System.Drawing.Size(107, 22)
        Me.DescontoTextBox.TabIndex = 2
        Me.DescontoTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 204)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(462, 2)
        Me.Label3.TabIndex = 320
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 166)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(462, 2)
        Me.Label4.TabIndex = 321
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(5, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(462, 2)
        Me.Label5.TabIndex = 322
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(462, 2)
        Me.Label6.TabIndex = 323
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(5, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(462, 22)
        Me.Label7.TabIndex = 324
        Me.Label7.Text = "Cadastro"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(5, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(2, 200)
        Me.Label8.TabIndex = 325
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(465, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(2, 200)
        Me.Label9.TabIndex = 326
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.Location = New System.Drawing.Point(179, 171)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(93, 30)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.Location = New System.Drawing.Point(277, 171)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(93, 30)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'ProdutoLabel
        '
        Me.ProdutoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ProdutoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProdutoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProdutoLabel.Location = New System.Drawing.Point(11, 9)
        Me.ProdutoLabel.Name = "ProdutoLabel"
        Me.ProdutoLabel.Size = New System.Drawing.Size(450, 22)
        Me.ProdutoLabel.TabIndex = 327
        Me.ProdutoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CadastroButton
        '
        Me.CadastroButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CadastroButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CadastroButton.Location = New System.Drawing.Point(80, 171)
        Me.CadastroButton.Name = "CadastroButton"
        Me.CadastroButton.Size = New System.Drawing.Size(93, 30)
        Me.CadastroButton.TabIndex = 7
        Me.CadastroButton.Text = "&Cadastro"
        Me.CadastroButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CadastroButton.UseVisualStyleBackColor = True
        '
        'FormValores
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 209)
        Me.ControlBox = False
        Me.Controls.Add(Me.CadastroButton)
        Me.Controls.Add(Me.ProdutoLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DescontoTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RecebidoTextBox)
        Me.Controls.Add(Me.Label221)
        Me.Controls.Add(Me.UnitarioTextBox)
        Me.Controls.Add(Me.Label220)
        Me.Controls.Add(Me.VendaTextBox)
        Me.Controls.Add(Me.Label219)
        Me.Controls.Add(Me.MargemTextBox)
        Me.Controls.Add(Me.Label218)
        Me.Controls.Add(Me.EmbalagemTextBox)
        Me.Controls.Add(Me.Label217)
        Me.Controls.Add(Me.CompraTextBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximumSize = New System.Drawing.Size(489, 248)
        Me.MinimumSize = New System.Drawing.Size(489, 248)
        Me.Name = "FormValores"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Valor de Cadastro"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label221 As System.Windows.Forms.Label
    Friend WithEvents UnitarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label220 As System.Windows.Forms.Label
    Friend WithEvents VendaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label219 As System.Windows.Forms.Label
    Friend WithEvents MargemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label218 As System.Windows.Forms.Label
    Friend WithEvents EmbalagemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label217 As System.Windows.Forms.Label
    Friend WithEvents CompraTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RecebidoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DescontoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents CadastroButton As System.Windows.Forms.Button
End Class
