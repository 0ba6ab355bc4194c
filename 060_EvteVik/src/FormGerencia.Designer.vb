<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGerencia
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGerencia))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.RelatorioButton = New System.Windows.Forms.Button()
        Me.LucratividadeButton = New System.Windows.Forms.Button()
        Me.RentabilidadeButtonRedim = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(617, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(775, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 548)
        Me.Label5.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 5
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(20, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 4
        Me.VersaoLabel.Text = "RalraRo Online 2.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RelatorioButton
        '
        Me.RelatorioButton.Image = CType(resources.GetObject("RelatorioButton.Image"), System.Drawing.Image)
        Me.RelatorioButton.Location = New System.Drawing.Point(20, 22)
        Me.RelatorioButton.Name = "RelatorioButton"
        Me.RelatorioButton.Size = New System.Drawing.Size(132, 81)
        Me.RelatorioButton.TabIndex = 0
        Me.RelatorioButton.Text = "Relatórios"
        Me.RelatorioButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RelatorioButton.UseVisualStyleBackColor = True
        '
        'LucratividadeButton
        '
        Me.LucratividadeButton.Image = CType(resources.GetObject("LucratividadeButton.Image"), System.Drawing.Image)
        Me.LucratividadeButton.Location = New System.Drawing.Point(185, 22)
        Me.LucratividadeButton.Name = "LucratividadeButton"
        Me.LucratividadeButton.Size = New System.Drawing.Size(132, 81)
        Me.LucratividadeButton.TabIndex = 1
        Me.LucratividadeButton.Text = "Lucratividade"
        Me.LucratividadeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.LucratividadeButton.UseVisualStyleBackColor = True
        '
        'RentabilidadeButtonRedim
        '
        Me.RentabilidadeButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.RentabilidadeButtonRedim.Image = CType(resources.GetObject("RentabilidadeButtonRedim.Image"), System.Drawing.Image)
        Me.RentabilidadeButtonRedim.Location = New System.Drawing.Point(352, 22)
        Me.RentabilidadeButtonRedim.Name = "RentabilidadeButtonRedim"
        Me.RentabilidadeButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.RentabilidadeButtonRedim.TabIndex = 2
        Me.RentabilidadeButtonRedim.Text = "Rentabilidade"
        Me.RentabilidadeButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RentabilidadeButtonRedim.UseVisualStyleBackColor = True
        '
        'FormGerencia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.RentabilidadeButtonRedim)
        Me.Controls.Add(Me.LucratividadeButton)
        Me.Controls.Add(Me.RelatorioButton)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormGerencia"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Módulo Gerência"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents RelatorioButton As System.Windows.Forms.Button
    Friend WithEvents LucratividadeButton As System.Windows.Forms.Button
    Friend WithEvents RentabilidadeButtonRedim As System.Windows.Forms.Button
End Class
