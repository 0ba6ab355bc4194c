<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPonto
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPonto))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F7Button = New System.Windows.Forms.Button()
        Me.LixeiraButton = New System.Windows.Forms.Button()
        Me.ManutencaoButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HoraLabel = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Location = New System.Drawing.Point(6, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(450, 2)
        Me.Label6.TabIndex = 30
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(457, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 135)
        Me.Label5.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 134)
        Me.Label4.TabIndex = 28
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(9, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(450, 2)
        Me.Label3.TabIndex = 27
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(8, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(450, 2)
        Me.Label2.TabIndex = 26
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(355, 82)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(95, 48)
        Me.F9Button.TabIndex = 25
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F7Button
        '
        Me.F7Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F7Button.Image = CType(resources.GetObject("F7Button.Image"), System.Drawing.Image)
        Me.F7Button.Location = New System.Drawing.Point(242, 82)
        Me.F7Button.Name = "F7Button"
        Me.F7Button.Size = New System.Drawing.Size(95, 48)
        Me.F7Button.TabIndex = 24
        Me.F7Button.Text = "F7"
        Me.F7Button.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.F7Button.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.F7Button.UseVisualStyleBackColor = True
        '
        'LixeiraButton
        '
        Me.LixeiraButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LixeiraButton.Image = CType(resources.GetObject("LixeiraButton.Image"), System.Drawing.Image)
        Me.LixeiraButton.Location = New System.Drawing.Point(129, 82)
        Me.LixeiraButton.Name = "LixeiraButton"
        Me.LixeiraButton.Size = New System.Drawing.Size(95, 48)
        Me.LixeiraButton.TabIndex = 23
        Me.LixeiraButton.Text = "Lixeira"
        Me.LixeiraButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.LixeiraButton.UseVisualStyleBackColor = True
        '
        'ManutencaoButton
        '
        Me.ManutencaoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ManutencaoButton.Image = CType(resources.GetObject("ManutencaoButton.Image"), System.Drawing.Image)
        Me.ManutencaoButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ManutencaoButton.Location = New System.Drawing.Point(13, 82)
        Me.ManutencaoButton.Name = "ManutencaoButton"
        Me.ManutencaoButton.Size = New System.Drawing.Size(95, 48)
        Me.ManutencaoButton.TabIndex = 22
        Me.ManutencaoButton.Text = "Manutenção"
        Me.ManutencaoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.ManutencaoButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(103, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 32)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Horas"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HoraLabel
        '
        Me.HoraLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HoraLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HoraLabel.Location = New System.Drawing.Point(220, 23)
        Me.HoraLabel.Name = "HoraLabel"
        Me.HoraLabel.Size = New System.Drawing.Size(127, 32)
        Me.HoraLabel.TabIndex = 31
        Me.HoraLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'FormPonto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(465, 141)
        Me.Controls.Add(Me.HoraLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.F7Button)
        Me.Controls.Add(Me.LixeiraButton)
        Me.Controls.Add(Me.ManutencaoButton)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "FormPonto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consulta de Ponto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents LixeiraButton As System.Windows.Forms.Button
    Friend WithEvents ManutencaoButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HoraLabel As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
