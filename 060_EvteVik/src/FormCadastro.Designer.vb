<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCadastro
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCadastro))
        Me.F9Button = New System.Windows.Forms.Button()
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.FabricanteButtonRedim = New System.Windows.Forms.Button()
        Me.CurvaButtonRedim = New System.Windows.Forms.Button()
        Me.TabelaButtonRedim = New System.Windows.Forms.Button()
        Me.PessoasButtonRedim = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(617, 471)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'Label5Redim
        '
        Me.Label5Redim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5Redim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5Redim.Location = New System.Drawing.Point(775, 6)
        Me.Label5Redim.Name = "Label5Redim"
        Me.Label5Redim.Size = New System.Drawing.Size(2, 548)
        Me.Label5Redim.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 15
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(20, 475)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 5
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FabricanteButtonRedim
        '
        Me.FabricanteButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FabricanteButtonRedim.Image = CType(resources.GetObject("FabricanteButtonRedim.Image"), System.Drawing.Image)
        Me.FabricanteButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.FabricanteButtonRedim.Name = "FabricanteButtonRedim"
        Me.FabricanteButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.FabricanteButtonRedim.TabIndex = 0
        Me.FabricanteButtonRedim.Text = "Fabricante"
        Me.FabricanteButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FabricanteButtonRedim.UseVisualStyleBackColor = True
        '
        'CurvaButtonRedim
        '
        Me.CurvaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CurvaButtonRedim.Image = CType(resources.GetObject("CurvaButtonRedim.Image"), System.Drawing.Image)
        Me.CurvaButtonRedim.Location = New System.Drawing.Point(483, 21)
        Me.CurvaButtonRedim.Name = "CurvaButtonRedim"
        Me.CurvaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.CurvaButtonRedim.TabIndex = 3
        Me.CurvaButtonRedim.Text = "Curva"
        Me.CurvaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CurvaButtonRedim.UseVisualStyleBackColor = True
        '
        'TabelaButtonRedim
        '
        Me.TabelaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TabelaButtonRedim.Image = CType(resources.GetObject("TabelaButtonRedim.Image"), System.Drawing.Image)
        Me.TabelaButtonRedim.Location = New System.Drawing.Point(328, 21)
        Me.TabelaButtonRedim.Name = "TabelaButtonRedim"
        Me.TabelaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.TabelaButtonRedim.TabIndex = 2
        Me.TabelaButtonRedim.Text = "Tabelas Auxiliares"
        Me.TabelaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TabelaButtonRedim.UseVisualStyleBackColor = True
        '
        'PessoasButtonRedim
        '
        Me.PessoasButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PessoasButtonRedim.Image = CType(resources.GetObject("PessoasButtonRedim.Image"), System.Drawing.Image)
        Me.PessoasButtonRedim.Location = New System.Drawing.Point(174, 21)
        Me.PessoasButtonRedim.Name = "PessoasButtonRedim"
        Me.PessoasButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.PessoasButtonRedim.TabIndex = 1
        Me.PessoasButtonRedim.Text = "Pessoas"
        Me.PessoasButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PessoasButtonRedim.UseVisualStyleBackColor = True
        '
        'FormCadastro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.PessoasButtonRedim)
        Me.Controls.Add(Me.TabelaButtonRedim)
        Me.Controls.Add(Me.CurvaButtonRedim)
        Me.Controls.Add(Me.FabricanteButtonRedim)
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
        Me.Name = "FormCadastro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Módulo Cadastro"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents F9Button As Button
    Friend WithEvents Label5Redim As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents VersaoLabel As Label
    Friend WithEvents FabricanteButtonRedim As Button
    Friend WithEvents CurvaButtonRedim As Button
    Friend WithEvents TabelaButtonRedim As Button
    Friend WithEvents PessoasButtonRedim As Button
End Class
