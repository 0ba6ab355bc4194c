<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInfIcms
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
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

    '是 Windows 窗体设计器所必需的。
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BaseLabel = New System.Windows.Forms.Label()
        Me.ValorLabel = New System.Windows.Forms.Label()
        Me.SubstituicaoLabel = New System.Windows.Forms.Label()
        Me.BaseTextBox = New System.Windows.Forms.TextBox()
        Me.ValorTextBox = New System.Windows.Forms.TextBox()
        Me.SubstituicaoTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(303, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 115)
        Me.Label4.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(2, 113)
        Me.Label3.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(298, 2)
        Me.Label2.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(298, 2)
        Me.Label1.TabIndex = 4
        '
        'BaseLabel
        '
        Me.BaseLabel.AutoSize = True
        Me.BaseLabel.Location = New System.Drawing.Point(11, 13)
        Me.BaseLabel.Name = "BaseLabel"
        Me.BaseLabel.Size = New System.Drawing.Size(173, 19)
        Me.BaseLabel.TabIndex = 8
        Me.BaseLabel.Text = "Base de Calculo Icms"
        '
        'ValorLabel
        '
        Me.ValorLabel.AutoSize = True
        Me.ValorLabel.Location = New System.Drawing.Point(11, 50)
        Me.ValorLabel.Name = "ValorLabel"
        Me.ValorLabel.Size = New System.Drawing.Size(154, 19)
        Me.ValorLabel.TabIndex = 9
        Me.ValorLabel.Text = "Valor de Total Icms"
        '
        'SubstituicaoLabel
        '
        Me.SubstituicaoLabel.AutoSize = True
        Me.SubstituicaoLabel.Location = New System.Drawing.Point(11, 89)
        Me.SubstituicaoLabel.Name = "SubstituicaoLabel"
        Me.SubstituicaoLabel.Size = New System.Drawing.Size(182, 19)
        Me.SubstituicaoLabel.TabIndex = 10
        Me.SubstituicaoLabel.Text = "Substituição Tributária"
        '
        'BaseTextBox
        '
        Me.BaseTextBox.Location = New System.Drawing.Point(198, 10)
        Me.BaseTextBox.Name = "BaseTextBox"
        Me.BaseTextBox.Size = New System.Drawing.Size(100, 26)
        Me.BaseTextBox.TabIndex = 11
        '
        'ValorTextBox
        '
        Me.ValorTextBox.Location = New System.Drawing.Point(197, 47)
        Me.ValorTextBox.Name = "ValorTextBox"
        Me.ValorTextBox.Size = New System.Drawing.Size(100, 26)
        Me.ValorTextBox.TabIndex = 12
        '
        'SubstituicaoTextBox
        '
        Me.SubstituicaoTextBox.Location = New System.Drawing.Point(197, 86)
        Me.SubstituicaoTextBox.Name = "SubstituicaoTextBox"
        Me.SubstituicaoTextBox.Size = New System.Drawing.Size(100, 26)
        Me.SubstituicaoTextBox.TabIndex = 13
        '
        'FormInfIcms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(309, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.SubstituicaoTextBox)
        Me.Controls.Add(Me.ValorTextBox)
        Me.Controls.Add(Me.BaseTextBox)
        Me.Controls.Add(Me.SubstituicaoLabel)
        Me.Controls.Add(Me.ValorLabel)
        Me.Controls.Add(Me.BaseLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(309, 123)
        Me.MinimumSize = New System.Drawing.Size(309, 123)
        Me.Name = "FormInfIcms"
        Me.Text = "FormInfIcms"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BaseLabel As System.Windows.Forms.Label
    Friend WithEvents ValorLabel As System.Windows.Forms.Label
    Friend WithEvents SubstituicaoLabel As System.Windows.Forms.Label
    Friend WithEvents BaseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SubstituicaoTextBox As System.Windows.Forms.TextBox
End Class
