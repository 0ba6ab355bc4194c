<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMenu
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
        Me.TerminalLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ImpressoraTextBox = New System.Windows.Forms.TextBox()
        Me.ImpressoraLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PortaTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ViasNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.TextoCheckBox = New System.Windows.Forms.CheckBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        CType(Me.ViasNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.TerminalLabel.AutoSize = True
        Me.TerminalLabel.Location = New System.Drawing.Point(12, 12)
        Me.TerminalLabel.Name = "TerminalLabel"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Impressora"
        Me.ImpressoraTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ImpressoraTextBox.Location = New System.Drawing.Point(100, 39)
        Me.ImpressoraTextBox.MaxLength = 1
        Me.ImpressoraTextBox.Name = "ImpressoraTextBox"
        Me.ImpressoraTextBox.Size = New System.Drawing.Size(30, 20)
        Me.ImpressoraTextBox.TabIndex = 0
        Me.ImpressoraLabel.AutoSize = True
        Me.ImpressoraLabel.Location = New System.Drawing.Point(140, 42)
        Me.ImpressoraLabel.Name = "ImpressoraLabel"
        Me.ImpressoraLabel.Text = "Nenhuma"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Porta"
        Me.PortaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.PortaTextBox.Location = New System.Drawing.Point(100, 69)
        Me.PortaTextBox.MaxLength = 2
        Me.PortaTextBox.Name = "PortaTextBox"
        Me.PortaTextBox.Size = New System.Drawing.Size(50, 20)
        Me.PortaTextBox.TabIndex = 1
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Vias do Cupom"
        Me.ViasNumericUpDown.Location = New System.Drawing.Point(100, 99)
        Me.ViasNumericUpDown.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.ViasNumericUpDown.Name = "ViasNumericUpDown"
        Me.ViasNumericUpDown.Size = New System.Drawing.Size(50, 20)
        Me.ViasNumericUpDown.TabIndex = 2
        Me.TextoCheckBox.AutoSize = True
        Me.TextoCheckBox.Location = New System.Drawing.Point(100, 129)
        Me.TextoCheckBox.Name = "TextoCheckBox"
        Me.TextoCheckBox.TabIndex = 3
        Me.TextoCheckBox.Text = "Arquivo Texto"
        Me.F12Button.Location = New System.Drawing.Point(180, 165)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 30)
        Me.F12Button.TabIndex = 4
        Me.F12Button.Text = "F12"
        Me.F9Button.Location = New System.Drawing.Point(265, 165)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 30)
        Me.F9Button.TabIndex = 5
        Me.F9Button.Text = "F9"
        Me.ClientSize = New System.Drawing.Size(352, 207)
        Me.Controls.Add(Me.TerminalLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ImpressoraTextBox)
        Me.Controls.Add(Me.ImpressoraLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PortaTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ViasNumericUpDown)
        Me.Controls.Add(Me.TextoCheckBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Menu Fiscal / Impressora"
        CType(Me.ViasNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents TerminalLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImpressoraTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImpressoraLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PortaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ViasNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextoCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
End Class
