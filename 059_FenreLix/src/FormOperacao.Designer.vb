<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOperacao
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOperacao))
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.TerminaisButtonRedim = New System.Windows.Forms.Button()
        Me.LiberarButtonRedim = New System.Windows.Forms.Button()
        Me.FechamentoButtonRedim = New System.Windows.Forms.Button()
        Me.RestauracaoButtonRedim = New System.Windows.Forms.Button()
        Me.AdmButtonRedim = New System.Windows.Forms.Button()
        Me.RelatoriosButtonRedim = New System.Windows.Forms.Button()
        Me.BackupButtonRedim = New System.Windows.Forms.Button()
        Me.NfeButtonRedim = New System.Windows.Forms.Button()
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
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(22, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 28
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'F9Button
        '
        Me.F9Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(619, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'TerminaisButtonRedim
        '
        Me.TerminaisButtonRedim.Image = CType(resources.GetObject("TerminaisButtonRedim.Image"), System.Drawing.Image)
        Me.TerminaisButtonRedim.Location = New System.Drawing.Point(21, 19)
        Me.TerminaisButtonRedim.Name = "TerminaisButtonRedim"
        Me.TerminaisButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.TerminaisButtonRedim.TabIndex = 0
        Me.TerminaisButtonRedim.Text = "&Terminais"
        Me.TerminaisButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TerminaisButtonRedim.UseVisualStyleBackColor = True
        '
        'LiberarButtonRedim
        '
        Me.LiberarButtonRedim.Image = CType(resources.GetObject("LiberarButtonRedim.Image"), System.Drawing.Image)
        Me.LiberarButtonRedim.Location = New System.Drawing.Point(171, 19)
        Me.LiberarButtonRedim.Name = "LiberarButtonRedim"
        Me.LiberarButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.LiberarButtonRedim.TabIndex = 1
        Me.LiberarButtonRedim.Text = "&Liberar"
        Me.LiberarButtonRedim.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LiberarButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.LiberarButtonRedim.UseVisualStyleBackColor = True
        '
        'FechamentoButtonRedim
        '
        Me.FechamentoButtonRedim.Image = CType(resources.GetObject("FechamentoButtonRedim.Image"), System.Drawing.Image)
        Me.FechamentoButtonRedim.Location = New System.Drawing.Point(322, 19)
        Me.FechamentoButtonRedim.Name = "FechamentoButtonRedim"
        Me.FechamentoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.FechamentoButtonRedim.TabIndex = 2
        Me.FechamentoButtonRedim.Text = "&Fechamento"
        Me.FechamentoButtonRedim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.FechamentoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FechamentoButtonRedim.UseVisualStyleBackColor = True
        '
        'RestauracaoButtonRedim
        '
        Me.RestauracaoButtonRedim.Image = CType(resources.GetObject("RestauracaoButtonRedim.Image"), System.Drawing.Image)
        Me.RestauracaoButtonRedim.Location = New System.Drawing.Point(472, 19)
        Me.RestauracaoButtonRedim.Name = "RestauracaoButtonRedim"
        Me.RestauracaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.RestauracaoButtonRedim.TabIndex = 3
        Me.RestauracaoButtonRedim.Text = "R&estauração"
        Me.RestauracaoButtonRedim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RestauracaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RestauracaoButtonRedim.UseVisualStyleBackColor = True
        '
        'AdmButtonRedim
        '
        Me.AdmButtonRedim.Image = CType(resources.GetObject("AdmButtonRedim.Image"), System.Drawing.Image)
        Me.AdmButtonRedim.Location = New System.Drawing.Point(21, 115)
        Me.AdmButtonRedim.Name = "AdmButtonRedim"
        Me.AdmButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.AdmButtonRedim.TabIndex = 5
        Me.AdmButtonRedim.Text = "&Administração (TEF e Outros)"
        Me.AdmButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AdmButtonRedim.UseVisualStyleBackColor = True
        '
        'RelatoriosButtonRedim
        '
        Me.RelatoriosButtonRedim.Image = CType(resources.GetObject("RelatoriosButtonRedim.Image"), System.Drawing.Image)
        Me.RelatoriosButtonRedim.Location = New System.Drawing.Point(171, 115)
        Me.RelatoriosButtonRedim.Name = "RelatoriosButtonRedim"
        Me.RelatoriosButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.RelatoriosButtonRedim.TabIndex = 6
        Me.RelatoriosButtonRedim.Text = "&Relatórios"
        Me.RelatoriosButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RelatoriosButtonRedim.UseVisualStyleBackColor = True
        '
        'BackupButtonRedim
        '
        Me.BackupButtonRedim.Image = CType(resources.GetObject("BackupButtonRedim.Image"), System.Drawing.Image)
        Me.BackupButtonRedim.Location = New System.Drawing.Point(621, 19)
        Me.BackupButtonRedim.Name = "BackupButtonRedim"
        Me.BackupButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.BackupButtonRedim.TabIndex = 4
        Me.BackupButtonRedim.Text = "&Backup"
        Me.BackupButtonRedim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BackupButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BackupButtonRedim.UseVisualStyleBackColor = True
        '
        'NfeButtonRedim
        '
        Me.NfeButtonRedim.Image = CType(resources.GetObject("NfeButtonRedim.Image"), System.Drawing.Image)
        Me.NfeButtonRedim.Location = New System.Drawing.Point(322, 115)
        Me.NfeButtonRedim.Name = "NfeButtonRedim"
        Me.NfeButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.NfeButtonRedim.TabIndex = 7
        Me.NfeButtonRedim.Text = "&NFe"
        Me.NfeButtonRedim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.NfeButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NfeButtonRedim.UseVisualStyleBackColor = True
        '
        'FormOperacao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.NfeButtonRedim)
        Me.Controls.Add(Me.BackupButtonRedim)
        Me.Controls.Add(Me.RelatoriosButtonRedim)
        Me.Controls.Add(Me.AdmButtonRedim)
        Me.Controls.Add(Me.RestauracaoButtonRedim)
        Me.Controls.Add(Me.FechamentoButtonRedim)
        Me.Controls.Add(Me.LiberarButtonRedim)
        Me.Controls.Add(Me.TerminaisButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormOperacao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Operação"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5Redim As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents TerminaisButtonRedim As System.Windows.Forms.Button
    Friend WithEvents LiberarButtonRedim As System.Windows.Forms.Button
    Friend WithEvents FechamentoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents RestauracaoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents AdmButtonRedim As System.Windows.Forms.Button
    Friend WithEvents RelatoriosButtonRedim As System.Windows.Forms.Button
    Friend WithEvents BackupButtonRedim As System.Windows.Forms.Button
    Friend WithEvents NfeButtonRedim As System.Windows.Forms.Button
End Class
