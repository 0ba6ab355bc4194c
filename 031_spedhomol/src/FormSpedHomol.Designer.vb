<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSpedHomol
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
        Me.components = New System.ComponentModel.Container()
        Me.SpedIcmsButton = New System.Windows.Forms.Button()
        Me.SpedPisButton = New System.Windows.Forms.Button()
        Me.SintegraButton = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'SpedIcmsButton
        '
        Me.SpedIcmsButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SpedIcmsButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpedIcmsButton.Location = New System.Drawing.Point(45, 31)
        Me.SpedIcmsButton.Name = "SpedIcmsButton"
        Me.SpedIcmsButton.Size = New System.Drawing.Size(75, 23)
        Me.SpedIcmsButton.TabIndex = 0
        Me.SpedIcmsButton.Text = "Sped &Icms"
        Me.SpedIcmsButton.UseVisualStyleBackColor = True
        '
        'SpedPisButton
        '
        Me.SpedPisButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SpedPisButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpedPisButton.Location = New System.Drawing.Point(143, 31)
        Me.SpedPisButton.Name = "SpedPisButton"
        Me.SpedPisButton.Size = New System.Drawing.Size(75, 23)
        Me.SpedPisButton.TabIndex = 1
        Me.SpedPisButton.Text = "Sped &Pis"
        Me.SpedPisButton.UseVisualStyleBackColor = True
        '
        'SintegraButton
        '
        Me.SintegraButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SintegraButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SintegraButton.Location = New System.Drawing.Point(241, 31)
        Me.SintegraButton.Name = "SintegraButton"
        Me.SintegraButton.Size = New System.Drawing.Size(75, 23)
        Me.SintegraButton.TabIndex = 2
        Me.SintegraButton.Text = "&Sintegra"
        Me.SintegraButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'FormSpedHomol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 82)
        Me.Controls.Add(Me.SintegraButton)
        Me.Controls.Add(Me.SpedPisButton)
        Me.Controls.Add(Me.SpedIcmsButton)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSpedHomol"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SpedHomologação"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SpedIcmsButton As Button
    Friend WithEvents SpedPisButton As Button
    Friend WithEvents SintegraButton As Button
    Friend WithEvents Timer1 As Timer
End Class
