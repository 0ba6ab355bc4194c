<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCliente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCliente))
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.ClienteButtonRedim = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.FechamentoButtonRedim = New System.Windows.Forms.Button()
        Me.bt_CobrancaRedim = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.ForeColor = System.Drawing.Color.Red
        Me.VersaoLabel.Location = New System.Drawing.Point(25, 479)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 4
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ClienteButtonRedim
        '
        Me.ClienteButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ClienteButtonRedim.Image = CType(resources.GetObject("ClienteButtonRedim.Image"), System.Drawing.Image)
        Me.ClienteButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.ClienteButtonRedim.Name = "ClienteButtonRedim"
        Me.ClienteButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ClienteButtonRedim.TabIndex = 0
        Me.ClienteButtonRedim.Text = "Cliente"
        Me.ClienteButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ClienteButtonRedim.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 554)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(770, 2)
        Me.Label2.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(770, 2)
        Me.Label3.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(7, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 548)
        Me.Label4.TabIndex = 8
        '
        'Label5Redim
        '
        Me.Label5Redim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5Redim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5Redim.Location = New System.Drawing.Point(775, 6)
        Me.Label5Redim.Name = "Label5Redim"
        Me.Label5Redim.Size = New System.Drawing.Size(2, 548)
        Me.Label5Redim.TabIndex = 9
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(619, 475)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'FechamentoButtonRedim
        '
        Me.FechamentoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.FechamentoButtonRedim.Image = CType(resources.GetObject("FechamentoButtonRedim.Image"), System.Drawing.Image)
        Me.FechamentoButtonRedim.Location = New System.Drawing.Point(170, 21)
        Me.FechamentoButtonRedim.Name = "FechamentoButtonRedim"
        Me.FechamentoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.FechamentoButtonRedim.TabIndex = 1
        Me.FechamentoButtonRedim.Text = "Fechamento"
        Me.FechamentoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FechamentoButtonRedim.UseVisualStyleBackColor = True
        '
        'bt_CobrancaRedim
        '
        Me.bt_CobrancaRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.bt_CobrancaRedim.Image = CType(resources.GetObject("bt_CobrancaRedim.Image"), System.Drawing.Image)
        Me.bt_CobrancaRedim.Location = New System.Drawing.Point(321, 21)
        Me.bt_CobrancaRedim.Name = "bt_CobrancaRedim"
        Me.bt_CobrancaRedim.Size = New System.Drawing.Size(132, 81)
        Me.bt_CobrancaRedim.TabIndex = 2
        Me.bt_CobrancaRedim.Text = "Cobrança"
        Me.bt_CobrancaRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.bt_CobrancaRedim.UseVisualStyleBackColor = True
        '
        'FormCliente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.bt_CobrancaRedim)
        Me.Controls.Add(Me.FechamentoButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.ClienteButtonRedim)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormCliente"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Módulo Cliente"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VersaoLabel As Label
    Friend WithEvents ClienteButtonRedim As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5Redim As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents FechamentoButtonRedim As Button
    Friend WithEvents bt_CobrancaRedim As Button
End Class
