<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTabela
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTabela))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PedidoLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PromocaoTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VencimentoMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PagamentoTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EstadualTextBox = New System.Windows.Forms.TextBox()
        Me.RetiradaTextBox = New System.Windows.Forms.TextBox()
        Me.CodigoTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LojaLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ArquivoTextBox = New System.Windows.Forms.TextBox()
        Me.ArquivoLabel = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.SimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.NroPedNaoRadioButton = New System.Windows.Forms.RadioButton()
        Me.NroPedSimRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Pedido"
        '
        'PedidoLabel
        '
        Me.PedidoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PedidoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PedidoLabel.Location = New System.Drawing.Point(102, 9)
        Me.PedidoLabel.Name = "PedidoLabel"
        Me.PedidoLabel.Size = New System.Drawing.Size(103, 25)
        Me.PedidoLabel.TabIndex = 1
        Me.PedidoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 19)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Promoção / Tabela /  Condição"
        '
        'PromocaoTextBox
        '
        Me.PromocaoTextBox.Location = New System.Drawing.Point(333, 157)
        Me.PromocaoTextBox.Name = "PromocaoTextBox"
        Me.PromocaoTextBox.Size = New System.Drawing.Size(93, 26)
        Me.PromocaoTextBox.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 251)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(198, 19)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Vencimento / Pagamento"
        '
        'VencimentoMaskedTextBox
        '
        Me.VencimentoMaskedTextBox.Location = New System.Drawing.Point(333, 244)
        Me.VencimentoMaskedTextBox.Mask = "00/00/0000"
        Me.VencimentoMaskedTextBox.Name = "VencimentoMaskedTextBox"
        Me.VencimentoMaskedTextBox.Size = New System.Drawing.Size(93, 26)
        Me.VencimentoMaskedTextBox.TabIndex = 5
        Me.VencimentoMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.VencimentoMaskedTextBox.ValidatingType = GetType(Date)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 277)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 19)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Retirada (S/N)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 189)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(197, 19)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Pagamento/Faturamento"
        '
        'PagamentoTextBox
        '
        Me.PagamentoTextBox.Location = New System.Drawing.Point(333, 186)
        Me.PagamentoTextBox.Name = "PagamentoTextBox"
        Me.PagamentoTextBox.Size = New System.Drawing.Size(93, 26)
        Me.PagamentoTextBox.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(4, 302)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(433, 2)
        Me.Label6.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(4, 342)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(433, 2)
        Me.Label7.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(4, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(433, 2)
        Me.Label8.TabIndex = 13
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(4, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(2, 338)
        Me.Label9.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(435, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(2, 340)
        Me.Label10.TabIndex = 15
        '
        'F12Button
        '
        Me.F12Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.F12Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(179, 308)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(78, 30)
        Me.F12Button.TabIndex = 7
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 218)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(189, 19)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Estadual / InterEstadual"
        '
        'EstadualTextBox
        '
        Me.EstadualTextBox.Location = New System.Drawing.Point(333, 215)
        Me.EstadualTextBox.Name = "EstadualTextBox"
        Me.EstadualTextBox.Size = New System.Drawing.Size(93, 26)
        Me.EstadualTextBox.TabIndex = 4
        '
        'RetiradaTextBox
        '
        Me.RetiradaTextBox.Location = New System.Drawing.Point(333, 273)
        Me.RetiradaTextBox.Name = "RetiradaTextBox"
        Me.RetiradaTextBox.Size = New System.Drawing.Size(51, 26)
        Me.RetiradaTextBox.TabIndex = 6
        '
        'CodigoTextBox
        '
        Me.CodigoTextBox.Location = New System.Drawing.Point(333, 127)
        Me.CodigoTextBox.Name = "CodigoTextBox"
        Me.CodigoTextBox.Size = New System.Drawing.Size(93, 26)
        Me.CodigoTextBox.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 130)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(184, 19)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "Código No Fornecedor"
        '
        'LojaLabel
        '
        Me.LojaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LojaLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LojaLabel.Location = New System.Drawing.Point(298, 9)
        Me.LojaLabel.Name = "LojaLabel"
        Me.LojaLabel.Size = New System.Drawing.Size(92, 25)
        Me.LojaLabel.TabIndex = 21
        Me.LojaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(245, 12)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(42, 19)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Loja"
        '
        'ArquivoTextBox
        '
        Me.ArquivoTextBox.Location = New System.Drawing.Point(155, 37)
        Me.ArquivoTextBox.Name = "ArquivoTextBox"
        Me.ArquivoTextBox.Size = New System.Drawing.Size(271, 26)
        Me.ArquivoTextBox.TabIndex = 0
        '
        'ArquivoLabel
        '
        Me.ArquivoLabel.AutoSize = True
        Me.ArquivoLabel.Location = New System.Drawing.Point(12, 40)
        Me.ArquivoLabel.Name = "ArquivoLabel"
        Me.ArquivoLabel.Size = New System.Drawing.Size(69, 19)
        Me.ArquivoLabel.TabIndex = 23
        Me.ArquivoLabel.Text = "Arquivo"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 99)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(258, 19)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Data e Hora no Nome do Arquivo"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NaoRadioButton)
        Me.Panel1.Controls.Add(Me.SimRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(274, 96)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(151, 28)
        Me.Panel1.TabIndex = 25
        '
        'NaoRadioButton
        '
        Me.NaoRadioButton.AutoSize = True
        Me.NaoRadioButton.Checked = True
        Me.NaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NaoRadioButton.Location = New System.Drawing.Point(19, 5)
        Me.NaoRadioButton.Name = "NaoRadioButton"
        Me.NaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NaoRadioButton.TabIndex = 1
        Me.NaoRadioButton.TabStop = True
        Me.NaoRadioButton.Text = "Não"
        Me.NaoRadioButton.UseVisualStyleBackColor = True
        '
        'SimRadioButton
        '
        Me.SimRadioButton.AutoSize = True
        Me.SimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimRadioButton.Location = New System.Drawing.Point(91, 5)
        Me.SimRadioButton.Name = "SimRadioButton"
        Me.SimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.SimRadioButton.TabIndex = 0
        Me.SimRadioButton.Text = "Sim"
        Me.SimRadioButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NroPedNaoRadioButton)
        Me.Panel2.Controls.Add(Me.NroPedSimRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(274, 65)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(151, 28)
        Me.Panel2.TabIndex = 27
        '
        'NroPedNaoRadioButton
        '
        Me.NroPedNaoRadioButton.AutoSize = True
        Me.NroPedNaoRadioButton.Checked = True
        Me.NroPedNaoRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NroPedNaoRadioButton.Location = New System.Drawing.Point(19, 5)
        Me.NroPedNaoRadioButton.Name = "NroPedNaoRadioButton"
        Me.NroPedNaoRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NroPedNaoRadioButton.TabIndex = 1
        Me.NroPedNaoRadioButton.TabStop = True
        Me.NroPedNaoRadioButton.Text = "Não"
        Me.NroPedNaoRadioButton.UseVisualStyleBackColor = True
        '
        'NroPedSimRadioButton
        '
        Me.NroPedSimRadioButton.AutoSize = True
        Me.NroPedSimRadioButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NroPedSimRadioButton.Location = New System.Drawing.Point(91, 5)
        Me.NroPedSimRadioButton.Name = "NroPedSimRadioButton"
        Me.NroPedSimRadioButton.Size = New System.Drawing.Size(51, 20)
        Me.NroPedSimRadioButton.TabIndex = 0
        Me.NroPedSimRadioButton.Text = "Sim"
        Me.NroPedSimRadioButton.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 68)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(239, 19)
        Me.Label15.TabIndex = 26
        Me.Label15.Text = "Número do Pedido no Arquivo"
        '
        'FormTabela
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 348)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ArquivoTextBox)
        Me.Controls.Add(Me.ArquivoLabel)
        Me.Controls.Add(Me.LojaLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CodigoTextBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.RetiradaTextBox)
        Me.Controls.Add(Me.EstadualTextBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PagamentoTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.VencimentoMaskedTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PromocaoTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PedidoLabel)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormTabela"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dados Do Pedido"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents PedidoLabel As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents PromocaoTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents VencimentoMaskedTextBox As MaskedTextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents PagamentoTextBox As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents F12Button As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents EstadualTextBox As TextBox
    Friend WithEvents RetiradaTextBox As TextBox
    Friend WithEvents CodigoTextBox As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents LojaLabel As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents ArquivoTextBox As TextBox
    Friend WithEvents ArquivoLabel As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents NaoRadioButton As RadioButton
    Friend WithEvents SimRadioButton As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents NroPedNaoRadioButton As RadioButton
    Friend WithEvents NroPedSimRadioButton As RadioButton
    Friend WithEvents Label15 As Label
End Class
