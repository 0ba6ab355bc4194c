<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormEntregas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CaixaLabel = New System.Windows.Forms.Label()
        Me.PeriodoLabel = New System.Windows.Forms.Label()
        Me.InicioMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.FinalMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.AbertasCheckBox = New System.Windows.Forms.CheckBox()
        Me.EntregadorLabel = New System.Windows.Forms.Label()
        Me.EntregadorTextBox = New System.Windows.Forms.TextBox()
        Me.EntregasDataGridView = New System.Windows.Forms.DataGridView()
        Me.PagamentosDataGridView = New System.Windows.Forms.DataGridView()
        Me.F3Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F6Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.F8Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        CType(Me.EntregasDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PagamentosDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CaixaLabel
        '
        Me.CaixaLabel.AutoSize = True
        Me.CaixaLabel.Location = New System.Drawing.Point(10, 12)
        Me.CaixaLabel.Name = "CaixaLabel"
        '
        'PeriodoLabel
        '
        Me.PeriodoLabel.AutoSize = True
        Me.PeriodoLabel.Location = New System.Drawing.Point(10, 45)
        Me.PeriodoLabel.Name = "PeriodoLabel"
        Me.PeriodoLabel.Text = "Período"
        '
        'InicioMaskedTextBox
        '
        Me.InicioMaskedTextBox.Location = New System.Drawing.Point(90, 42)
        Me.InicioMaskedTextBox.Mask = "00/00/0000"
        Me.InicioMaskedTextBox.Name = "InicioMaskedTextBox"
        Me.InicioMaskedTextBox.Size = New System.Drawing.Size(110, 26)
        Me.InicioMaskedTextBox.TabIndex = 0
        '
        'FinalMaskedTextBox
        '
        Me.FinalMaskedTextBox.Location = New System.Drawing.Point(210, 42)
        Me.FinalMaskedTextBox.Mask = "00/00/0000"
        Me.FinalMaskedTextBox.Name = "FinalMaskedTextBox"
        Me.FinalMaskedTextBox.Size = New System.Drawing.Size(110, 26)
        Me.FinalMaskedTextBox.TabIndex = 1
        '
        'AbertasCheckBox
        '
        Me.AbertasCheckBox.AutoSize = True
        Me.AbertasCheckBox.Checked = True
        Me.AbertasCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AbertasCheckBox.Location = New System.Drawing.Point(340, 44)
        Me.AbertasCheckBox.Name = "AbertasCheckBox"
        Me.AbertasCheckBox.TabIndex = 2
        Me.AbertasCheckBox.Text = "Somente não recebidas"
        '
        'EntregadorLabel
        '
        Me.EntregadorLabel.AutoSize = True
        Me.EntregadorLabel.Location = New System.Drawing.Point(560, 45)
        Me.EntregadorLabel.Name = "EntregadorLabel"
        Me.EntregadorLabel.Text = "Entregador"
        '
        'EntregadorTextBox
        '
        Me.EntregadorTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.EntregadorTextBox.Location = New System.Drawing.Point(660, 42)
        Me.EntregadorTextBox.MaxLength = 5
        Me.EntregadorTextBox.Name = "EntregadorTextBox"
        Me.EntregadorTextBox.Size = New System.Drawing.Size(80, 26)
        Me.EntregadorTextBox.TabIndex = 3
        '
        'EntregasDataGridView
        '
        Me.EntregasDataGridView.AllowUserToAddRows = False
        Me.EntregasDataGridView.AllowUserToDeleteRows = False
        Me.EntregasDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntregasDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.EntregasDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.EntregasDataGridView.Location = New System.Drawing.Point(10, 80)
        Me.EntregasDataGridView.MultiSelect = False
        Me.EntregasDataGridView.Name = "EntregasDataGridView"
        Me.EntregasDataGridView.RowHeadersVisible = False
        Me.EntregasDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EntregasDataGridView.Size = New System.Drawing.Size(730, 300)
        Me.EntregasDataGridView.TabIndex = 4
        '
        'PagamentosDataGridView
        '
        Me.PagamentosDataGridView.AllowUserToAddRows = False
        Me.PagamentosDataGridView.AllowUserToDeleteRows = False
        Me.PagamentosDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PagamentosDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.PagamentosDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PagamentosDataGridView.Location = New System.Drawing.Point(10, 390)
        Me.PagamentosDataGridView.Name = "PagamentosDataGridView"
        Me.PagamentosDataGridView.RowHeadersVisible = False
        Me.PagamentosDataGridView.Size = New System.Drawing.Size(730, 100)
        Me.PagamentosDataGridView.TabIndex = 5
        Me.PagamentosDataGridView.TabStop = False
        '
        'F3Button
        '
        Me.F3Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F3Button.Location = New System.Drawing.Point(10, 500)
        Me.F3Button.Name = "F3Button"
        Me.F3Button.Size = New System.Drawing.Size(110, 39)
        Me.F3Button.TabIndex = 6
        Me.F3Button.Text = "F3 Produtos"
        Me.F3Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F5Button.Location = New System.Drawing.Point(130, 500)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(110, 39)
        Me.F5Button.TabIndex = 7
        Me.F5Button.Text = "F5 Pesquisar"
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F6Button
        '
        Me.F6Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F6Button.Location = New System.Drawing.Point(250, 500)
        Me.F6Button.Name = "F6Button"
        Me.F6Button.Size = New System.Drawing.Size(110, 39)
        Me.F6Button.TabIndex = 8
        Me.F6Button.Text = "F6 Liberar"
        Me.F6Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F7Button.Location = New System.Drawing.Point(370, 500)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(110, 39)
        Me.F7Button.TabIndex = 9
        Me.F7Button.Text = "F7 Receber"
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'F8Button
        '
        Me.F8Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F8Button.Location = New System.Drawing.Point(490, 500)
        Me.F8Button.Name = "F8Button"
        Me.F8Button.Size = New System.Drawing.Size(110, 39)
        Me.F8Button.TabIndex = 10
        Me.F8Button.Text = "F8 Estornar"
        Me.F8Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.F9Button.Location = New System.Drawing.Point(610, 500)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(110, 39)
        Me.F9Button.TabIndex = 11
        Me.F9Button.Text = "F9 Sair"
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'FormEntregas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 550)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F8Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.F6Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F3Button)
        Me.Controls.Add(Me.PagamentosDataGridView)
        Me.Controls.Add(Me.EntregasDataGridView)
        Me.Controls.Add(Me.EntregadorTextBox)
        Me.Controls.Add(Me.EntregadorLabel)
        Me.Controls.Add(Me.AbertasCheckBox)
        Me.Controls.Add(Me.FinalMaskedTextBox)
        Me.Controls.Add(Me.InicioMaskedTextBox)
        Me.Controls.Add(Me.PeriodoLabel)
        Me.Controls.Add(Me.CaixaLabel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "FormEntregas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entregas"
        CType(Me.EntregasDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PagamentosDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CaixaLabel As System.Windows.Forms.Label
    Friend WithEvents PeriodoLabel As System.Windows.Forms.Label
    Friend WithEvents InicioMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents FinalMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents AbertasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EntregadorLabel As System.Windows.Forms.Label
    Friend WithEvents EntregadorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EntregasDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents PagamentosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents F3Button As System.Windows.Forms.Button
    Friend WithEvents F5Button As System.Windows.Forms.Button
    Friend WithEvents F6Button As System.Windows.Forms.Button
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button

End Class
