<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEstoque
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEstoque))
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.MovControladoButtonRedim = New System.Windows.Forms.Button()
        Me.ImprimeButtonRedim = New System.Windows.Forms.Button()
        Me.ManutençãoButtonRedim = New System.Windows.Forms.Button()
        Me.bt_avaliacaoRedim = New System.Windows.Forms.Button()
        Me.InventarioButtonRedim = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.MovimentacaoButtonRedim = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label5Redim
        '
        Me.Label5Redim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5Redim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5Redim.Location = New System.Drawing.Point(775, 6)
        Me.Label5Redim.Name = "Label5Redim"
        Me.Label5Redim.Size = New System.Drawing.Size(2, 548)
        Me.Label5Redim.TabIndex = 16
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 13
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(18, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 7
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MovControladoButtonRedim
        '
        Me.MovControladoButtonRedim.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MovControladoButtonRedim.Image = CType(resources.GetObject("MovControladoButtonRedim.Image"), System.Drawing.Image)
        Me.MovControladoButtonRedim.Location = New System.Drawing.Point(19, 118)
        Me.MovControladoButtonRedim.Name = "MovControladoButtonRedim"
        Me.MovControladoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.MovControladoButtonRedim.TabIndex = 5
        Me.MovControladoButtonRedim.Text = "Movimentação &Controlados"
        Me.MovControladoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.MovControladoButtonRedim.UseVisualStyleBackColor = True
        '
        'ImprimeButtonRedim
        '
        Me.ImprimeButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ImprimeButtonRedim.Image = CType(resources.GetObject("ImprimeButtonRedim.Image"), System.Drawing.Image)
        Me.ImprimeButtonRedim.Location = New System.Drawing.Point(624, 21)
        Me.ImprimeButtonRedim.Name = "ImprimeButtonRedim"
        Me.ImprimeButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ImprimeButtonRedim.TabIndex = 4
        Me.ImprimeButtonRedim.Text = "Im&prime"
        Me.ImprimeButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ImprimeButtonRedim.UseVisualStyleBackColor = True
        '
        'ManutençãoButtonRedim
        '
        Me.ManutençãoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ManutençãoButtonRedim.Image = CType(resources.GetObject("ManutençãoButtonRedim.Image"), System.Drawing.Image)
        Me.ManutençãoButtonRedim.Location = New System.Drawing.Point(171, 21)
        Me.ManutençãoButtonRedim.Name = "ManutençãoButtonRedim"
        Me.ManutençãoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ManutençãoButtonRedim.TabIndex = 1
        Me.ManutençãoButtonRedim.Text = "&Manutenção de Nota"
        Me.ManutençãoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ManutençãoButtonRedim.UseVisualStyleBackColor = True
        '
        'bt_avaliacaoRedim
        '
        Me.bt_avaliacaoRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_avaliacaoRedim.Image = CType(resources.GetObject("bt_avaliacaoRedim.Image"), System.Drawing.Image)
        Me.bt_avaliacaoRedim.Location = New System.Drawing.Point(473, 21)
        Me.bt_avaliacaoRedim.Name = "bt_avaliacaoRedim"
        Me.bt_avaliacaoRedim.Size = New System.Drawing.Size(132, 81)
        Me.bt_avaliacaoRedim.TabIndex = 3
        Me.bt_avaliacaoRedim.Text = "&Avaliação"
        Me.bt_avaliacaoRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.bt_avaliacaoRedim.UseVisualStyleBackColor = True
        '
        'InventarioButtonRedim
        '
        Me.InventarioButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.InventarioButtonRedim.Image = CType(resources.GetObject("InventarioButtonRedim.Image"), System.Drawing.Image)
        Me.InventarioButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.InventarioButtonRedim.Name = "InventarioButtonRedim"
        Me.InventarioButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.InventarioButtonRedim.TabIndex = 0
        Me.InventarioButtonRedim.Text = "&Inventário"
        Me.InventarioButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.InventarioButtonRedim.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(627, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'MovimentacaoButtonRedim
        '
        Me.MovimentacaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MovimentacaoButtonRedim.Image = CType(resources.GetObject("MovimentacaoButtonRedim.Image"), System.Drawing.Image)
        Me.MovimentacaoButtonRedim.Location = New System.Drawing.Point(322, 21)
        Me.MovimentacaoButtonRedim.Name = "MovimentacaoButtonRedim"
        Me.MovimentacaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.MovimentacaoButtonRedim.TabIndex = 2
        Me.MovimentacaoButtonRedim.Text = "M&ovimentação"
        Me.MovimentacaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.MovimentacaoButtonRedim.UseVisualStyleBackColor = True
        '
        'FormEstoque
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.MovControladoButtonRedim)
        Me.Controls.Add(Me.ImprimeButtonRedim)
        Me.Controls.Add(Me.ManutençãoButtonRedim)
        Me.Controls.Add(Me.bt_avaliacaoRedim)
        Me.Controls.Add(Me.InventarioButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.MovimentacaoButtonRedim)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormEstoque"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Estoque"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5Redim As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents VersaoLabel As Label
    Friend WithEvents MovimentacaoButtonRedim As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents InventarioButtonRedim As Button
    Friend WithEvents ManutençãoButtonRedim As Button
    Friend WithEvents bt_avaliacaoRedim As Button
    Friend WithEvents ImprimeButtonRedim As Button
    Friend WithEvents MovControladoButtonRedim As Button
End Class
