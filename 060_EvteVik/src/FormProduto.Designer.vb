<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProduto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProduto))
        Me.PromocaoButtonRedim = New System.Windows.Forms.Button()
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.PrecoButtonRedim = New System.Windows.Forms.Button()
        Me.ProdutoButtonRedim = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.PadraoButtonRedim = New System.Windows.Forms.Button()
        Me.DadosButtonRedim = New System.Windows.Forms.Button()
        Me.AutomaticoButtonRedim = New System.Windows.Forms.Button()
        Me.HistoricoButtonRedim = New System.Windows.Forms.Button()
        Me.DadosComuButtonRedim = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'PromocaoButtonRedim
        '
        Me.PromocaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PromocaoButtonRedim.Image = CType(resources.GetObject("PromocaoButtonRedim.Image"), System.Drawing.Image)
        Me.PromocaoButtonRedim.Location = New System.Drawing.Point(622, 21)
        Me.PromocaoButtonRedim.Name = "PromocaoButtonRedim"
        Me.PromocaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.PromocaoButtonRedim.TabIndex = 4
        Me.PromocaoButtonRedim.Text = "Promoção"
        Me.PromocaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PromocaoButtonRedim.UseVisualStyleBackColor = True
        '
        'Label5Redim
        '
        Me.Label5Redim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5Redim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5Redim.Location = New System.Drawing.Point(775, 6)
        Me.Label5Redim.Name = "Label5Redim"
        Me.Label5Redim.Size = New System.Drawing.Size(2, 548)
        Me.Label5Redim.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 22
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 21
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(24, 478)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 20
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrecoButtonRedim
        '
        Me.PrecoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PrecoButtonRedim.Image = CType(resources.GetObject("PrecoButtonRedim.Image"), System.Drawing.Image)
        Me.PrecoButtonRedim.Location = New System.Drawing.Point(473, 21)
        Me.PrecoButtonRedim.Name = "PrecoButtonRedim"
        Me.PrecoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.PrecoButtonRedim.TabIndex = 3
        Me.PrecoButtonRedim.Text = "Preço Comunicação"
        Me.PrecoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PrecoButtonRedim.UseVisualStyleBackColor = True
        '
        'ProdutoButtonRedim
        '
        Me.ProdutoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ProdutoButtonRedim.Image = CType(resources.GetObject("ProdutoButtonRedim.Image"), System.Drawing.Image)
        Me.ProdutoButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.ProdutoButtonRedim.Name = "ProdutoButtonRedim"
        Me.ProdutoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ProdutoButtonRedim.TabIndex = 0
        Me.ProdutoButtonRedim.Text = "Cadastro"
        Me.ProdutoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ProdutoButtonRedim.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(627, 474)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'PadraoButtonRedim
        '
        Me.PadraoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PadraoButtonRedim.Image = CType(resources.GetObject("PadraoButtonRedim.Image"), System.Drawing.Image)
        Me.PadraoButtonRedim.Location = New System.Drawing.Point(324, 115)
        Me.PadraoButtonRedim.Name = "PadraoButtonRedim"
        Me.PadraoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.PadraoButtonRedim.TabIndex = 8
        Me.PadraoButtonRedim.Text = "Padrão de Seleção"
        Me.PadraoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PadraoButtonRedim.UseVisualStyleBackColor = True
        '
        'DadosButtonRedim
        '
        Me.DadosButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DadosButtonRedim.Image = CType(resources.GetObject("DadosButtonRedim.Image"), System.Drawing.Image)
        Me.DadosButtonRedim.Location = New System.Drawing.Point(19, 115)
        Me.DadosButtonRedim.Name = "DadosButtonRedim"
        Me.DadosButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.DadosButtonRedim.TabIndex = 5
        Me.DadosButtonRedim.Text = "Dados Fiscais"
        Me.DadosButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DadosButtonRedim.UseVisualStyleBackColor = True
        '
        'AutomaticoButtonRedim
        '
        Me.AutomaticoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.AutomaticoButtonRedim.Image = CType(resources.GetObject("AutomaticoButtonRedim.Image"), System.Drawing.Image)
        Me.AutomaticoButtonRedim.Location = New System.Drawing.Point(324, 21)
        Me.AutomaticoButtonRedim.Name = "AutomaticoButtonRedim"
        Me.AutomaticoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.AutomaticoButtonRedim.TabIndex = 2
        Me.AutomaticoButtonRedim.Text = "Preço Automático"
        Me.AutomaticoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AutomaticoButtonRedim.UseVisualStyleBackColor = True
        '
        'HistoricoButtonRedim
        '
        Me.HistoricoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.HistoricoButtonRedim.Image = CType(resources.GetObject("HistoricoButtonRedim.Image"), System.Drawing.Image)
        Me.HistoricoButtonRedim.Location = New System.Drawing.Point(172, 21)
        Me.HistoricoButtonRedim.Name = "HistoricoButtonRedim"
        Me.HistoricoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.HistoricoButtonRedim.TabIndex = 1
        Me.HistoricoButtonRedim.Text = "Histórico"
        Me.HistoricoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.HistoricoButtonRedim.UseVisualStyleBackColor = True
        '
        'DadosComuButtonRedim
        '
        Me.DadosComuButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DadosComuButtonRedim.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DadosComuButtonRedim.Image = CType(resources.GetObject("DadosComuButtonRedim.Image"), System.Drawing.Image)
        Me.DadosComuButtonRedim.Location = New System.Drawing.Point(172, 115)
        Me.DadosComuButtonRedim.Name = "DadosComuButtonRedim"
        Me.DadosComuButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.DadosComuButtonRedim.TabIndex = 6
        Me.DadosComuButtonRedim.Text = "Dados Fiscais Comunicação"
        Me.DadosComuButtonRedim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DadosComuButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DadosComuButtonRedim.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FormProduto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.DadosComuButtonRedim)
        Me.Controls.Add(Me.HistoricoButtonRedim)
        Me.Controls.Add(Me.AutomaticoButtonRedim)
        Me.Controls.Add(Me.PadraoButtonRedim)
        Me.Controls.Add(Me.DadosButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.PromocaoButtonRedim)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.PrecoButtonRedim)
        Me.Controls.Add(Me.ProdutoButtonRedim)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormProduto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Produto"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PromocaoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents Label5Redim As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents PrecoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents ProdutoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents PadraoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents DadosButtonRedim As System.Windows.Forms.Button
    Friend WithEvents AutomaticoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents HistoricoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents DadosComuButtonRedim As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
