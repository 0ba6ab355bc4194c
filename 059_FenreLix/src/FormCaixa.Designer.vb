<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCaixa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCaixa))
        Me.SairButton = New System.Windows.Forms.Button()
        Me.OperacaoButton = New System.Windows.Forms.Button()
        Me.AtendimentoButton = New System.Windows.Forms.Button()
        Me.CheckoutButton = New System.Windows.Forms.Button()
        Me.ContratoLabel = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.ConsultaButton = New System.Windows.Forms.Button()
        Me.PontoButton = New System.Windows.Forms.Button()
        Me.ExpedicaoButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'SairButton
        '
        Me.SairButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SairButton.BackColor = System.Drawing.Color.Transparent
        Me.SairButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SairButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.SairButton.FlatAppearance.BorderSize = 0
        Me.SairButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.SairButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SairButton.ForeColor = System.Drawing.Color.White
        Me.SairButton.Location = New System.Drawing.Point(706, 487)
        Me.SairButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SairButton.Name = "SairButton"
        Me.SairButton.Size = New System.Drawing.Size(77, 34)
        Me.SairButton.TabIndex = 6
        Me.SairButton.Text = "&Sair"
        Me.SairButton.UseVisualStyleBackColor = False
        '
        'OperacaoButton
        '
        Me.OperacaoButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OperacaoButton.BackColor = System.Drawing.Color.Transparent
        Me.OperacaoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.OperacaoButton.FlatAppearance.BorderSize = 0
        Me.OperacaoButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.OperacaoButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OperacaoButton.ForeColor = System.Drawing.Color.Navy
        Me.OperacaoButton.Location = New System.Drawing.Point(28, 190)
        Me.OperacaoButton.Name = "OperacaoButton"
        Me.OperacaoButton.Size = New System.Drawing.Size(223, 49)
        Me.OperacaoButton.TabIndex = 2
        Me.OperacaoButton.Text = "&Operação"
        Me.OperacaoButton.UseVisualStyleBackColor = False
        '
        'AtendimentoButton
        '
        Me.AtendimentoButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AtendimentoButton.BackColor = System.Drawing.Color.Transparent
        Me.AtendimentoButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AtendimentoButton.FlatAppearance.BorderSize = 0
        Me.AtendimentoButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.AtendimentoButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AtendimentoButton.ForeColor = System.Drawing.Color.Navy
        Me.AtendimentoButton.Location = New System.Drawing.Point(28, 104)
        Me.AtendimentoButton.Name = "AtendimentoButton"
        Me.AtendimentoButton.Size = New System.Drawing.Size(223, 49)
        Me.AtendimentoButton.TabIndex = 1
        Me.AtendimentoButton.Text = "&Atendimento"
        Me.AtendimentoButton.UseVisualStyleBackColor = False
        Me.AtendimentoButton.Visible = False
        '
        'CheckoutButton
        '
        Me.CheckoutButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CheckoutButton.BackColor = System.Drawing.Color.Transparent
        Me.CheckoutButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CheckoutButton.FlatAppearance.BorderSize = 0
        Me.CheckoutButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckoutButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckoutButton.ForeColor = System.Drawing.Color.Navy
        Me.CheckoutButton.Location = New System.Drawing.Point(28, 29)
        Me.CheckoutButton.Name = "CheckoutButton"
        Me.CheckoutButton.Size = New System.Drawing.Size(223, 49)
        Me.CheckoutButton.TabIndex = 0
        Me.CheckoutButton.Text = "&Check-Out"
        Me.CheckoutButton.UseVisualStyleBackColor = False
        '
        'ContratoLabel
        '
        Me.ContratoLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ContratoLabel.AutoSize = True
        Me.ContratoLabel.BackColor = System.Drawing.Color.Transparent
        Me.ContratoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContratoLabel.ForeColor = System.Drawing.Color.White
        Me.ContratoLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ContratoLabel.Location = New System.Drawing.Point(368, 502)
        Me.ContratoLabel.Name = "ContratoLabel"
        Me.ContratoLabel.Size = New System.Drawing.Size(55, 14)
        Me.ContratoLabel.TabIndex = 8
        Me.ContratoLabel.Text = "Contrato"
        '
        'VersaoLabel
        '
        Me.VersaoLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.VersaoLabel.AutoSize = True
        Me.VersaoLabel.BackColor = System.Drawing.Color.Transparent
        Me.VersaoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoLabel.ForeColor = System.Drawing.Color.White
        Me.VersaoLabel.Location = New System.Drawing.Point(368, 487)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(46, 14)
        Me.VersaoLabel.TabIndex = 7
        Me.VersaoLabel.Text = "Versão"
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConsultaButton
        '
        Me.ConsultaButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ConsultaButton.BackColor = System.Drawing.Color.Transparent
        Me.ConsultaButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ConsultaButton.FlatAppearance.BorderSize = 0
        Me.ConsultaButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ConsultaButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConsultaButton.ForeColor = System.Drawing.Color.Navy
        Me.ConsultaButton.Location = New System.Drawing.Point(28, 273)
        Me.ConsultaButton.Name = "ConsultaButton"
        Me.ConsultaButton.Size = New System.Drawing.Size(223, 49)
        Me.ConsultaButton.TabIndex = 3
        Me.ConsultaButton.Text = "Co&nsulta"
        Me.ConsultaButton.UseVisualStyleBackColor = False
        '
        'PontoButton
        '
        Me.PontoButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PontoButton.BackColor = System.Drawing.Color.Transparent
        Me.PontoButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PontoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.PontoButton.FlatAppearance.BorderSize = 0
        Me.PontoButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.PontoButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PontoButton.ForeColor = System.Drawing.Color.Navy
        Me.PontoButton.Location = New System.Drawing.Point(28, 353)
        Me.PontoButton.Margin = New System.Windows.Forms.Padding(0)
        Me.PontoButton.Name = "PontoButton"
        Me.PontoButton.Size = New System.Drawing.Size(223, 49)
        Me.PontoButton.TabIndex = 4
        Me.PontoButton.Text = "&Ponto"
        Me.PontoButton.UseVisualStyleBackColor = False
        '
        'ExpedicaoButton
        '
        Me.ExpedicaoButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ExpedicaoButton.BackColor = System.Drawing.Color.Transparent
        Me.ExpedicaoButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExpedicaoButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.ExpedicaoButton.FlatAppearance.BorderSize = 0
        Me.ExpedicaoButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ExpedicaoButton.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExpedicaoButton.ForeColor = System.Drawing.Color.Navy
        Me.ExpedicaoButton.Location = New System.Drawing.Point(28, 429)
        Me.ExpedicaoButton.Margin = New System.Windows.Forms.Padding(0)
        Me.ExpedicaoButton.Name = "ExpedicaoButton"
        Me.ExpedicaoButton.Size = New System.Drawing.Size(223, 49)
        Me.ExpedicaoButton.TabIndex = 5
        Me.ExpedicaoButton.Text = "&Expedição"
        Me.ExpedicaoButton.UseVisualStyleBackColor = False
        '
        'FormCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(792, 530)
        Me.Controls.Add(Me.ExpedicaoButton)
        Me.Controls.Add(Me.PontoButton)
        Me.Controls.Add(Me.ConsultaButton)
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.ContratoLabel)
        Me.Controls.Add(Me.SairButton)
        Me.Controls.Add(Me.OperacaoButton)
        Me.Controls.Add(Me.AtendimentoButton)
        Me.Controls.Add(Me.CheckoutButton)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MinimumSize = New System.Drawing.Size(808, 568)
        Me.Name = "FormCaixa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Welsarel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SairButton As System.Windows.Forms.Button
    Friend WithEvents OperacaoButton As System.Windows.Forms.Button
    Friend WithEvents AtendimentoButton As System.Windows.Forms.Button
    Friend WithEvents CheckoutButton As System.Windows.Forms.Button
    Friend WithEvents ContratoLabel As System.Windows.Forms.Label
    Friend WithEvents VersaoLabel As System.Windows.Forms.Label
    Friend WithEvents ConsultaButton As System.Windows.Forms.Button
    Friend WithEvents PontoButton As System.Windows.Forms.Button
    Friend WithEvents ExpedicaoButton As Button
End Class
