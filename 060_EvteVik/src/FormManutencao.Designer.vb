<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormManutencao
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
    'Você pode modificá-lo usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormManutencao))
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.DadosButtonRedim = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ParametroButtonRedim = New System.Windows.Forms.Button()
        Me.LojaButtonRedim = New System.Windows.Forms.Button()
        Me.LimpezaButtonRedim = New System.Windows.Forms.Button()
        Me.SistemaButtonRedim = New System.Windows.Forms.Button()
        Me.ConciliacaoButtonRedim = New System.Windows.Forms.Button()
        Me.InativaButtonRedim = New System.Windows.Forms.Button()
        Me.ExportarButtonRedim = New System.Windows.Forms.Button()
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
        Me.Label5Redim.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 31
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 30
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 29
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(22, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 8
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DadosButtonRedim
        '
        Me.DadosButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.DadosButtonRedim.Image = CType(resources.GetObject("DadosButtonRedim.Image"), System.Drawing.Image)
        Me.DadosButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.DadosButtonRedim.Name = "DadosButtonRedim"
        Me.DadosButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.DadosButtonRedim.TabIndex = 0
        Me.DadosButtonRedim.Text = "Banco de Dados"
        Me.DadosButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DadosButtonRedim.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(619, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ParametroButtonRedim
        '
        Me.ParametroButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ParametroButtonRedim.Image = CType(resources.GetObject("ParametroButtonRedim.Image"), System.Drawing.Image)
        Me.ParametroButtonRedim.Location = New System.Drawing.Point(465, 21)
        Me.ParametroButtonRedim.Name = "ParametroButtonRedim"
        Me.ParametroButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ParametroButtonRedim.TabIndex = 3
        Me.ParametroButtonRedim.Text = "Parâmetros"
        Me.ParametroButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ParametroButtonRedim.UseVisualStyleBackColor = True
        '
        'LojaButtonRedim
        '
        Me.LojaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LojaButtonRedim.Image = CType(resources.GetObject("LojaButtonRedim.Image"), System.Drawing.Image)
        Me.LojaButtonRedim.Location = New System.Drawing.Point(168, 21)
        Me.LojaButtonRedim.Name = "LojaButtonRedim"
        Me.LojaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.LojaButtonRedim.TabIndex = 1
        Me.LojaButtonRedim.Text = "Lojas"
        Me.LojaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.LojaButtonRedim.UseVisualStyleBackColor = True
        '
        'LimpezaButtonRedim
        '
        Me.LimpezaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LimpezaButtonRedim.Image = CType(resources.GetObject("LimpezaButtonRedim.Image"), System.Drawing.Image)
        Me.LimpezaButtonRedim.Location = New System.Drawing.Point(315, 21)
        Me.LimpezaButtonRedim.Name = "LimpezaButtonRedim"
        Me.LimpezaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.LimpezaButtonRedim.TabIndex = 2
        Me.LimpezaButtonRedim.Text = "Limpeza"
        Me.LimpezaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.LimpezaButtonRedim.UseVisualStyleBackColor = True
        '
        'SistemaButtonRedim
        '
        Me.SistemaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.SistemaButtonRedim.Image = CType(resources.GetObject("SistemaButtonRedim.Image"), System.Drawing.Image)
        Me.SistemaButtonRedim.Location = New System.Drawing.Point(616, 21)
        Me.SistemaButtonRedim.Name = "SistemaButtonRedim"
        Me.SistemaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.SistemaButtonRedim.TabIndex = 4
        Me.SistemaButtonRedim.Text = "Sistema"
        Me.SistemaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SistemaButtonRedim.UseVisualStyleBackColor = True
        '
        'ConciliacaoButtonRedim
        '
        Me.ConciliacaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ConciliacaoButtonRedim.Image = CType(resources.GetObject("ConciliacaoButtonRedim.Image"), System.Drawing.Image)
        Me.ConciliacaoButtonRedim.Location = New System.Drawing.Point(19, 108)
        Me.ConciliacaoButtonRedim.Name = "ConciliacaoButtonRedim"
        Me.ConciliacaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ConciliacaoButtonRedim.TabIndex = 5
        Me.ConciliacaoButtonRedim.Text = "Conciliação"
        Me.ConciliacaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ConciliacaoButtonRedim.UseVisualStyleBackColor = True
        '
        'InativaButtonRedim
        '
        Me.InativaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.InativaButtonRedim.Image = CType(resources.GetObject("InativaButtonRedim.Image"), System.Drawing.Image)
        Me.InativaButtonRedim.Location = New System.Drawing.Point(168, 108)
        Me.InativaButtonRedim.Name = "InativaButtonRedim"
        Me.InativaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.InativaButtonRedim.TabIndex = 6
        Me.InativaButtonRedim.Text = " Produto"
        Me.InativaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.InativaButtonRedim.UseVisualStyleBackColor = True
        '
        'ExportarButtonRedim
        '
        Me.ExportarButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ExportarButtonRedim.Image = CType(resources.GetObject("ExportarButtonRedim.Image"), System.Drawing.Image)
        Me.ExportarButtonRedim.Location = New System.Drawing.Point(315, 108)
        Me.ExportarButtonRedim.Name = "ExportarButtonRedim"
        Me.ExportarButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ExportarButtonRedim.TabIndex = 7
        Me.ExportarButtonRedim.Text = "Exportar"
        Me.ExportarButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExportarButtonRedim.UseVisualStyleBackColor = True
        '
        'FormManutencao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.ExportarButtonRedim)
        Me.Controls.Add(Me.InativaButtonRedim)
        Me.Controls.Add(Me.ConciliacaoButtonRedim)
        Me.Controls.Add(Me.SistemaButtonRedim)
        Me.Controls.Add(Me.LimpezaButtonRedim)
        Me.Controls.Add(Me.LojaButtonRedim)
        Me.Controls.Add(Me.ParametroButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.DadosButtonRedim)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormManutencao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manutenção"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5Redim As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents VersaoLabel As Label
    Friend WithEvents DadosButtonRedim As Button
    Friend WithEvents F9Button As Button
    Friend WithEvents ParametroButtonRedim As Button
    Friend WithEvents LojaButtonRedim As Button
    Friend WithEvents LimpezaButtonRedim As Button
    Friend WithEvents SistemaButtonRedim As Button
    Friend WithEvents ConciliacaoButtonRedim As Button
    Friend WithEvents InativaButtonRedim As Button
    Friend WithEvents ExportarButtonRedim As Button
End Class
