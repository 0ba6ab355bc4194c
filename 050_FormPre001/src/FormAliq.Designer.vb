<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormAliq
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.AliquotaLabel = New System.Windows.Forms.Label()
        Me.AliquotaTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'AliquotaLabel
        '
        Me.AliquotaLabel.AutoSize = True
        Me.AliquotaLabel.Location = New System.Drawing.Point(12, 15)
        Me.AliquotaLabel.Name = "AliquotaLabel"
        Me.AliquotaLabel.Text = "Alíquota ICMS %"
        '
        'AliquotaTextBox
        '
        Me.AliquotaTextBox.Location = New System.Drawing.Point(110, 12)
        Me.AliquotaTextBox.MaxLength = 6
        Me.AliquotaTextBox.Name = "AliquotaTextBox"
        Me.AliquotaTextBox.Size = New System.Drawing.Size(60, 20)
        Me.AliquotaTextBox.TabIndex = 0
        '
        'FormAliq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(185, 45)
        Me.ControlBox = False
        Me.Controls.Add(Me.AliquotaLabel)
        Me.Controls.Add(Me.AliquotaTextBox)
        Me.KeyPreview = True
        Me.Name = "FormAliq"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alíquota"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents AliquotaLabel As System.Windows.Forms.Label
    Friend WithEvents AliquotaTextBox As System.Windows.Forms.TextBox
End Class
