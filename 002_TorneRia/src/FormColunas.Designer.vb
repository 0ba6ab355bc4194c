<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormColunas
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.CodigoCheckBox = New System.Windows.Forms.CheckBox()
        Me.CodigoCheckBox.AutoSize = True
        Me.CodigoCheckBox.Checked = True
        Me.CodigoCheckBox.Location = New System.Drawing.Point(20, 15)
        Me.CodigoCheckBox.Name = "CodigoCheckBox"
        Me.CodigoCheckBox.TabIndex = 0
        Me.CodigoCheckBox.Text = "Código"
        Me.Controls.Add(Me.CodigoCheckBox)
        Me.NomeCheckBox = New System.Windows.Forms.CheckBox()
        Me.NomeCheckBox.AutoSize = True
        Me.NomeCheckBox.Checked = True
        Me.NomeCheckBox.Location = New System.Drawing.Point(20, 40)
        Me.NomeCheckBox.Name = "NomeCheckBox"
        Me.NomeCheckBox.TabIndex = 1
        Me.NomeCheckBox.Text = "Nome"
        Me.Controls.Add(Me.NomeCheckBox)
        Me.ValorCheckBox = New System.Windows.Forms.CheckBox()
        Me.ValorCheckBox.AutoSize = True
        Me.ValorCheckBox.Checked = True
        Me.ValorCheckBox.Location = New System.Drawing.Point(20, 65)
        Me.ValorCheckBox.Name = "ValorCheckBox"
        Me.ValorCheckBox.TabIndex = 2
        Me.ValorCheckBox.Text = "Valor"
        Me.Controls.Add(Me.ValorCheckBox)
        Me.DescontoCheckBox = New System.Windows.Forms.CheckBox()
        Me.DescontoCheckBox.AutoSize = True
        Me.DescontoCheckBox.Checked = True
        Me.DescontoCheckBox.Location = New System.Drawing.Point(20, 90)
        Me.DescontoCheckBox.Name = "DescontoCheckBox"
        Me.DescontoCheckBox.TabIndex = 3
        Me.DescontoCheckBox.Text = "Desconto"
        Me.Controls.Add(Me.DescontoCheckBox)
        Me.ApagarCheckBox = New System.Windows.Forms.CheckBox()
        Me.ApagarCheckBox.AutoSize = True
        Me.ApagarCheckBox.Checked = True
        Me.ApagarCheckBox.Location = New System.Drawing.Point(20, 115)
        Me.ApagarCheckBox.Name = "ApagarCheckBox"
        Me.ApagarCheckBox.TabIndex = 4
        Me.ApagarCheckBox.Text = "A Pagar"
        Me.Controls.Add(Me.ApagarCheckBox)
        Me.SaldoCheckBox = New System.Windows.Forms.CheckBox()
        Me.SaldoCheckBox.AutoSize = True
        Me.SaldoCheckBox.Checked = True
        Me.SaldoCheckBox.Location = New System.Drawing.Point(20, 140)
        Me.SaldoCheckBox.Name = "SaldoCheckBox"
        Me.SaldoCheckBox.TabIndex = 5
        Me.SaldoCheckBox.Text = "Saldo"
        Me.Controls.Add(Me.SaldoCheckBox)
        Me.LimiteCheckBox = New System.Windows.Forms.CheckBox()
        Me.LimiteCheckBox.AutoSize = True
        Me.LimiteCheckBox.Checked = True
        Me.LimiteCheckBox.Location = New System.Drawing.Point(20, 165)
        Me.LimiteCheckBox.Name = "LimiteCheckBox"
        Me.LimiteCheckBox.TabIndex = 6
        Me.LimiteCheckBox.Text = "Limite"
        Me.Controls.Add(Me.LimiteCheckBox)
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f9Button.Location = New System.Drawing.Point(20, 195)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(75, 30)
        Me.f9Button.TabIndex = 7
        Me.f9Button.Text = "F9"
        Me.Controls.Add(Me.f9Button)
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f12Button.Location = New System.Drawing.Point(105, 195)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(75, 30)
        Me.f12Button.TabIndex = 8
        Me.f12Button.Text = "F12"
        Me.Controls.Add(Me.f12Button)
        Me.ClientSize = New System.Drawing.Size(200, 240)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormColunas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PRA102 - Colunas"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents CodigoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NomeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ValorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescontoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ApagarCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaldoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LimiteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents f12Button As System.Windows.Forms.Button
End Class
