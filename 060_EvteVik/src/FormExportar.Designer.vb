<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExportar
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TipoLabel = New System.Windows.Forms.Label()
        Me.TipoComboBox = New System.Windows.Forms.ComboBox()
        Me.PastaLabel = New System.Windows.Forms.Label()
        Me.PastaTextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TipoLabel
        '
        Me.TipoLabel.Location = New System.Drawing.Point(12, 15)
        Me.TipoLabel.Name = "TipoLabel"
        Me.TipoLabel.Size = New System.Drawing.Size(60, 17)
        Me.TipoLabel.Text = "Arquivo"
        '
        'TipoComboBox
        '
        Me.TipoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TipoComboBox.Location = New System.Drawing.Point(78, 12)
        Me.TipoComboBox.Name = "TipoComboBox"
        Me.TipoComboBox.Size = New System.Drawing.Size(200, 21)
        Me.TipoComboBox.TabIndex = 0
        '
        'PastaLabel
        '
        Me.PastaLabel.Location = New System.Drawing.Point(12, 45)
        Me.PastaLabel.Name = "PastaLabel"
        Me.PastaLabel.Size = New System.Drawing.Size(60, 17)
        Me.PastaLabel.Text = "Pasta"
        '
        'PastaTextBox
        '
        Me.PastaTextBox.Location = New System.Drawing.Point(78, 42)
        Me.PastaTextBox.Name = "PastaTextBox"
        Me.PastaTextBox.Size = New System.Drawing.Size(300, 20)
        Me.PastaTextBox.TabIndex = 1
        '
        'F12Button
        '
        Me.F12Button.Location = New System.Drawing.Point(182, 80)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(95, 30)
        Me.F12Button.TabIndex = 2
        Me.F12Button.Text = "F12 - Gerar"
        '
        'F9Button
        '
        Me.F9Button.Location = New System.Drawing.Point(283, 80)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(95, 30)
        Me.F9Button.TabIndex = 3
        Me.F9Button.Text = "F9 - Sair"
        '
        'FormExportar
        '
        Me.ClientSize = New System.Drawing.Size(390, 122)
        Me.Controls.Add(Me.TipoLabel)
        Me.Controls.Add(Me.TipoComboBox)
        Me.Controls.Add(Me.PastaLabel)
        Me.Controls.Add(Me.PastaTextBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormExportar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TipoLabel As System.Windows.Forms.Label
    Friend WithEvents TipoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PastaLabel As System.Windows.Forms.Label
    Friend WithEvents PastaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
End Class
