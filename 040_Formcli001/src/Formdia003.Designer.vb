<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Formdia003
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.EfetuaLabel = New System.Windows.Forms.Label()
        Me.DiaTextBox = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'EfetuaLabel
        '
        Me.EfetuaLabel.AutoSize = True
        Me.EfetuaLabel.Location = New System.Drawing.Point(38, 35)
        Me.EfetuaLabel.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.EfetuaLabel.Name = "EfetuaLabel"
        Me.EfetuaLabel.Size = New System.Drawing.Size(375, 19)
        Me.EfetuaLabel.TabIndex = 0
        Me.EfetuaLabel.Text = "Cliente que não efetuam compras ha              dias"
        '
        'DiaTextBox
        '
        Me.DiaTextBox.Location = New System.Drawing.Point(329, 30)
        Me.DiaTextBox.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.DiaTextBox.MaxLength = 3
        Me.DiaTextBox.Name = "DiaTextBox"
        Me.DiaTextBox.Size = New System.Drawing.Size(37, 26)
        Me.DiaTextBox.TabIndex = 1
        Me.DiaTextBox.Text = "30"
        Me.DiaTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Timer1
        '
        '
        'Formdia003
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 85)
        Me.ControlBox = False
        Me.Controls.Add(Me.DiaTextBox)
        Me.Controls.Add(Me.EfetuaLabel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "Formdia003"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents EfetuaLabel As Label
    Friend WithEvents DiaTextBox As TextBox
    Friend WithEvents Timer1 As Timer
End Class
