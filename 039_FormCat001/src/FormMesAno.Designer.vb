<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMesAno
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMesAno))
        Me.DataMaskedTextBox = New System.Windows.Forms.MaskedTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'DataMaskedTextBox
        '
        Me.DataMaskedTextBox.Location = New System.Drawing.Point(59, 11)
        Me.DataMaskedTextBox.Mask = "00/0000"
        Me.DataMaskedTextBox.Name = "DataMaskedTextBox"
        Me.DataMaskedTextBox.Size = New System.Drawing.Size(72, 26)
        Me.DataMaskedTextBox.TabIndex = 1
        Me.DataMaskedTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(2, 70)
        Me.Label1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(187, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(2, 70)
        Me.Label2.TabIndex = 3
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(26, 44)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(64, 23)
        Me.F9Button.TabIndex = 4
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.Location = New System.Drawing.Point(96, 44)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(64, 23)
        Me.F12Button.TabIndex = 5
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(5, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(183, 2)
        Me.Label3.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(5, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(183, 2)
        Me.Label4.TabIndex = 7
        '
        'FormMesAno
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(194, 77)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataMaskedTextBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormMesAno"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecionar Período"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
End Class
