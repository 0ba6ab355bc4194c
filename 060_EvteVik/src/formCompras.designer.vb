<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCompras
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCompras))
        Me.Label5Redim = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.ManutençãoButtonRedim = New System.Windows.Forms.Button()
        Me.PedidoButtonRedim = New System.Windows.Forms.Button()
        Me.RecepcaoButtonRedim = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.ComunicacaoButtonRedim = New System.Windows.Forms.Button()
        Me.TransferenciaButtonRedim = New System.Windows.Forms.Button()
        Me.CondicaoButtonRedim = New System.Windows.Forms.Button()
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
        Me.VersaoLabel.Location = New System.Drawing.Point(24, 480)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(144, 61)
        Me.VersaoLabel.TabIndex = 12
        Me.VersaoLabel.Text = "Welsarel Online 1.0"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ManutençãoButtonRedim
        '
        Me.ManutençãoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ManutençãoButtonRedim.Image = CType(resources.GetObject("ManutençãoButtonRedim.Image"), System.Drawing.Image)
        Me.ManutençãoButtonRedim.Location = New System.Drawing.Point(168, 21)
        Me.ManutençãoButtonRedim.Name = "ManutençãoButtonRedim"
        Me.ManutençãoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ManutençãoButtonRedim.TabIndex = 1
        Me.ManutençãoButtonRedim.Text = "Manutenção"
        Me.ManutençãoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ManutençãoButtonRedim.UseVisualStyleBackColor = True
        '
        'PedidoButtonRedim
        '
        Me.PedidoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PedidoButtonRedim.Image = CType(resources.GetObject("PedidoButtonRedim.Image"), System.Drawing.Image)
        Me.PedidoButtonRedim.Location = New System.Drawing.Point(19, 21)
        Me.PedidoButtonRedim.Name = "PedidoButtonRedim"
        Me.PedidoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.PedidoButtonRedim.TabIndex = 0
        Me.PedidoButtonRedim.Text = "Pedido"
        Me.PedidoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PedidoButtonRedim.UseVisualStyleBackColor = True
        '
        'RecepcaoButtonRedim
        '
        Me.RecepcaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.RecepcaoButtonRedim.Image = CType(resources.GetObject("RecepcaoButtonRedim.Image"), System.Drawing.Image)
        Me.RecepcaoButtonRedim.Location = New System.Drawing.Point(316, 21)
        Me.RecepcaoButtonRedim.Name = "RecepcaoButtonRedim"
        Me.RecepcaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.RecepcaoButtonRedim.TabIndex = 2
        Me.RecepcaoButtonRedim.Text = "Recepção"
        Me.RecepcaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RecepcaoButtonRedim.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(615, 476)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(132, 68)
        Me.F9Button.TabIndex = 6
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'ComunicacaoButtonRedim
        '
        Me.ComunicacaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ComunicacaoButtonRedim.Image = CType(resources.GetObject("ComunicacaoButtonRedim.Image"), System.Drawing.Image)
        Me.ComunicacaoButtonRedim.Location = New System.Drawing.Point(610, 21)
        Me.ComunicacaoButtonRedim.Name = "ComunicacaoButtonRedim"
        Me.ComunicacaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.ComunicacaoButtonRedim.TabIndex = 4
        Me.ComunicacaoButtonRedim.Text = "Comunicação"
        Me.ComunicacaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ComunicacaoButtonRedim.UseVisualStyleBackColor = True
        '
        'TransferenciaButtonRedim
        '
        Me.TransferenciaButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.TransferenciaButtonRedim.Image = CType(resources.GetObject("TransferenciaButtonRedim.Image"), System.Drawing.Image)
        Me.TransferenciaButtonRedim.Location = New System.Drawing.Point(465, 21)
        Me.TransferenciaButtonRedim.Name = "TransferenciaButtonRedim"
        Me.TransferenciaButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.TransferenciaButtonRedim.TabIndex = 3
        Me.TransferenciaButtonRedim.Text = "Transferência"
        Me.TransferenciaButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TransferenciaButtonRedim.UseVisualStyleBackColor = True
        '
        'CondicaoButtonRedim
        '
        Me.CondicaoButtonRedim.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CondicaoButtonRedim.Image = CType(resources.GetObject("CondicaoButtonRedim.Image"), System.Drawing.Image)
        Me.CondicaoButtonRedim.Location = New System.Drawing.Point(19, 111)
        Me.CondicaoButtonRedim.Name = "CondicaoButtonRedim"
        Me.CondicaoButtonRedim.Size = New System.Drawing.Size(132, 81)
        Me.CondicaoButtonRedim.TabIndex = 5
        Me.CondicaoButtonRedim.Text = "Condição Comercial"
        Me.CondicaoButtonRedim.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CondicaoButtonRedim.UseVisualStyleBackColor = True
        '
        'FormCompras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.CondicaoButtonRedim)
        Me.Controls.Add(Me.TransferenciaButtonRedim)
        Me.Controls.Add(Me.ComunicacaoButtonRedim)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.RecepcaoButtonRedim)
        Me.Controls.Add(Me.Label5Redim)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.ManutençãoButtonRedim)
        Me.Controls.Add(Me.PedidoButtonRedim)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormCompras"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compras"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5Redim As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents ManutençãoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents PedidoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents RecepcaoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents ComunicacaoButtonRedim As System.Windows.Forms.Button
    Friend WithEvents TransferenciaButtonRedim As System.Windows.Forms.Button
    Friend WithEvents CondicaoButtonRedim As System.Windows.Forms.Button
End Class
