<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormJustificativa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormJustificativa))
        Me.JustificativaTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.F12Button = New System.Windows.Forms.Button()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.NumInicioLabel = New System.Windows.Forms.Label()
        Me.NumInicioTextBox = New System.Windows.Forms.TextBox()
        Me.NumFimLabel = New System.Windows.Forms.Label()
        Me.NumFimTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'JustificativaTextBox
        '
        Me.JustificativaTextBox.AccessibleDescription = ""
        Me.JustificativaTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.JustificativaTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.JustificativaTextBox.Location = New System.Drawing.Point(11, 82)
        Me.JustificativaTextBox.MaxLength = 255
        Me.JustificativaTextBox.Multiline = True
        Me.JustificativaTextBox.Name = "JustificativaTextBox"
        Me.JustificativaTextBox.Size = New System.Drawing.Size(411, 97)
        Me.JustificativaTextBox.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(7, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 19)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Justificativa"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(5, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 2)
        Me.Label1.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 226)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(424, 2)
        Me.Label2.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(5, 5)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(1, 222)
        Me.Label6.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(428, 4)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(1, 223)
        Me.Label7.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Location = New System.Drawing.Point(6, 183)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(424, 2)
        Me.Label8.TabIndex = 13
        '
        'F12Button
        '
        Me.F12Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F12Button.Image = CType(resources.GetObject("F12Button.Image"), System.Drawing.Image)
        Me.F12Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F12Button.Location = New System.Drawing.Point(223, 187)
        Me.F12Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F12Button.Name = "F12Button"
        Me.F12Button.Size = New System.Drawing.Size(100, 35)
        Me.F12Button.TabIndex = 9
        Me.F12Button.Text = "F12"
        Me.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12Button.UseVisualStyleBackColor = True
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.F9Button.Location = New System.Drawing.Point(119, 187)
        Me.F9Button.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(100, 35)
        Me.F9Button.TabIndex = 8
        Me.F9Button.Text = "F9"
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'NumInicioLabel
        '
        Me.NumInicioLabel.AutoSize = True
        Me.NumInicioLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumInicioLabel.Location = New System.Drawing.Point(7, 9)
        Me.NumInicioLabel.Name = "NumInicioLabel"
        Me.NumInicioLabel.Size = New System.Drawing.Size(118, 19)
        Me.NumInicioLabel.TabIndex = 0
        Me.NumInicioLabel.Text = "Número Inicial"
        '
        'NumInicioTextBox
        '
        Me.NumInicioTextBox.AccessibleDescription = ""
        Me.NumInicioTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumInicioTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumInicioTextBox.Location = New System.Drawing.Point(11, 31)
        Me.NumInicioTextBox.MaxLength = 9
        Me.NumInicioTextBox.Name = "NumInicioTextBox"
        Me.NumInicioTextBox.Size = New System.Drawing.Size(134, 26)
        Me.NumInicioTextBox.TabIndex = 1
        '
        'NumFimLabel
        '
        Me.NumFimLabel.AutoSize = True
        Me.NumFimLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumFimLabel.Location = New System.Drawing.Point(283, 9)
        Me.NumFimLabel.Name = "NumFimLabel"
        Me.NumFimLabel.Size = New System.Drawing.Size(111, 19)
        Me.NumFimLabel.TabIndex = 2
        Me.NumFimLabel.Text = "Número Final"
        '
        'NumFimTextBox
        '
        Me.NumFimTextBox.AccessibleDescription = ""
        Me.NumFimTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.NumFimTextBox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumFimTextBox.Location = New System.Drawing.Point(287, 31)
        Me.NumFimTextBox.MaxLength = 9
        Me.NumFimTextBox.Name = "NumFimTextBox"
        Me.NumFimTextBox.Size = New System.Drawing.Size(134, 26)
        Me.NumFimTextBox.TabIndex = 3
        '
        'FormJustificativa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 230)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.NumFimLabel)
        Me.Controls.Add(Me.NumFimTextBox)
        Me.Controls.Add(Me.NumInicioLabel)
        Me.Controls.Add(Me.NumInicioTextBox)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.F12Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.JustificativaTextBox)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(450, 269)
        Me.MinimumSize = New System.Drawing.Size(450, 269)
        Me.Name = "FormJustificativa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "-"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents JustificativaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents F12Button As System.Windows.Forms.Button
    Public WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents NumInicioLabel As System.Windows.Forms.Label
    Friend WithEvents NumInicioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NumFimLabel As System.Windows.Forms.Label
    Friend WithEvents NumFimTextBox As System.Windows.Forms.TextBox
End Class
