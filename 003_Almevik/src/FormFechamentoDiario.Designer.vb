<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFechamentoDiario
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
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.LabelMensagem = New System.Windows.Forms.Label()
        Me.RichTextBoxList = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Location = New System.Drawing.Point(312, 514)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(75, 31)
        Me.F12Button.TabIndex = 1
        Me.F12Button.Text = "F12"
        Me.F12Button.UseVisualStyleBackColor = True
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Location = New System.Drawing.Point(220, 514)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 31)
        Me.F9Button.TabIndex = 2
        Me.F9Button.Text = "F9"
        Me.F9Button.UseVisualStyleBackColor = True
        Me.LabelMensagem.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMensagem.ForeColor = System.Drawing.Color.Red
        Me.LabelMensagem.Location = New System.Drawing.Point(21, 15)
        Me.LabelMensagem.Name = "LabelMensagem"
        Me.LabelMensagem.Size = New System.Drawing.Size(560, 120)
        Me.LabelMensagem.TabIndex = 3
        Me.LabelMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RichTextBoxList.Location = New System.Drawing.Point(21, 145)
        Me.RichTextBoxList.Name = "RichTextBoxList"
        Me.RichTextBoxList.Size = New System.Drawing.Size(560, 359)
        Me.RichTextBoxList.TabIndex = 0
        Me.RichTextBoxList.Text = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(607, 561)
        Me.Controls.Add(Me.RichTextBoxList)
        Me.Controls.Add(Me.LabelMensagem)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFechamentoDiario"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fechamento Diário"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents LabelMensagem As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxList As System.Windows.Forms.RichTextBox
End Class
