<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPar001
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
        Me.F2Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'F2Button
        '
        Me.F2Button.Location = New System.Drawing.Point(20, 20)
        Me.F2Button.Name = "F2Button"
        Me.F2Button.Size = New System.Drawing.Size(260, 32)
        Me.F2Button.TabIndex = 0
        Me.F2Button.Text = "F2 - Preço Fornecedor"
        Me.F2Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Location = New System.Drawing.Point(20, 62)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(260, 32)
        Me.F9Button.TabIndex = 1
        Me.F9Button.Text = "F9 - Sair"
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'FormPar001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 114)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F2Button)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPar001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parâmetros"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents F2Button As Button
    Friend WithEvents F9Button As Button
End Class
