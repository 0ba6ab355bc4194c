<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEmail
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
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.EmailTextBox = New System.Windows.Forms.TextBox()
        Me.AssuntoLabel = New System.Windows.Forms.Label()
        Me.AssuntoTextBox = New System.Windows.Forms.TextBox()
        Me.MsgLabel = New System.Windows.Forms.Label()
        Me.MsgTextBox = New System.Windows.Forms.TextBox()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.EmailLabel.Location = New System.Drawing.Point(12, 12)
        Me.EmailLabel.Name = "EmailLabel"
        Me.EmailLabel.Size = New System.Drawing.Size(80, 20)
        Me.EmailLabel.Text = "E-mail"
        Me.EmailTextBox.Location = New System.Drawing.Point(95, 10)
        Me.EmailTextBox.Name = "EmailTextBox"
        Me.EmailTextBox.Size = New System.Drawing.Size(430, 22)
        Me.EmailTextBox.TabIndex = 0
        Me.AssuntoLabel.Location = New System.Drawing.Point(12, 42)
        Me.AssuntoLabel.Name = "AssuntoLabel"
        Me.AssuntoLabel.Size = New System.Drawing.Size(80, 20)
        Me.AssuntoLabel.Text = "Assunto"
        Me.AssuntoTextBox.Location = New System.Drawing.Point(95, 40)
        Me.AssuntoTextBox.Name = "AssuntoTextBox"
        Me.AssuntoTextBox.Size = New System.Drawing.Size(430, 22)
        Me.AssuntoTextBox.TabIndex = 1
        Me.MsgLabel.Location = New System.Drawing.Point(12, 72)
        Me.MsgLabel.Name = "MsgLabel"
        Me.MsgLabel.Size = New System.Drawing.Size(80, 20)
        Me.MsgLabel.Text = "Mensagem"
        Me.MsgTextBox.Location = New System.Drawing.Point(95, 70)
        Me.MsgTextBox.Multiline = True
        Me.MsgTextBox.Name = "MsgTextBox"
        Me.MsgTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.MsgTextBox.Size = New System.Drawing.Size(430, 180)
        Me.MsgTextBox.TabIndex = 2
        Me.F12Button.Location = New System.Drawing.Point(280, 262)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 28)
        Me.F12Button.TabIndex = 3
        Me.F12Button.Text = "F12"
        Me.F12Button.UseVisualStyleBackColor = True
        Me.F9Button.Location = New System.Drawing.Point(190, 262)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 28)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.UseVisualStyleBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(540, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.EmailLabel)
        Me.Controls.Add(Me.EmailTextBox)
        Me.Controls.Add(Me.AssuntoLabel)
        Me.Controls.Add(Me.AssuntoTextBox)
        Me.Controls.Add(Me.MsgLabel)
        Me.Controls.Add(Me.MsgTextBox)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FormEmail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-mail"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Public WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AssuntoLabel As System.Windows.Forms.Label
    Public WithEvents AssuntoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MsgLabel As System.Windows.Forms.Label
    Public WithEvents MsgTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
End Class
