<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormObs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormObs))
        Me.f12Button = New System.Windows.Forms.Button()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.linhaRight = New System.Windows.Forms.Label()
        Me.linhaLeft = New System.Windows.Forms.Label()
        Me.linhaBotton = New System.Windows.Forms.Label()
        Me.LinhaTop = New System.Windows.Forms.Label()
        Me.textObs = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'f12Button
        '
        Me.f12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f12Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(275, 322)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(75, 30)
        Me.f12Button.TabIndex = 2
        Me.f12Button.Text = "F12"
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'f9Button
        '
        Me.f9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.f9Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.f9Button.Location = New System.Drawing.Point(184, 322)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(75, 30)
        Me.f9Button.TabIndex = 3
        Me.f9Button.Text = "F9"
        Me.f9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'linhaRight
        '
        Me.linhaRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linhaRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaRight.Location = New System.Drawing.Point(542, 5)
        Me.linhaRight.Name = "linhaRight"
        Me.linhaRight.Size = New System.Drawing.Size(2, 351)
        Me.linhaRight.TabIndex = 11
        '
        'linhaLeft
        '
        Me.linhaLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.linhaLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaLeft.Location = New System.Drawing.Point(7, 6)
        Me.linhaLeft.Name = "linhaLeft"
        Me.linhaLeft.Size = New System.Drawing.Size(2, 351)
        Me.linhaLeft.TabIndex = 10
        '
        'linhaBotton
        '
        Me.linhaBotton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linhaBotton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaBotton.Location = New System.Drawing.Point(7, 355)
        Me.linhaBotton.Name = "linhaBotton"
        Me.linhaBotton.Size = New System.Drawing.Size(535, 2)
        Me.linhaBotton.TabIndex = 9
        '
        'LinhaTop
        '
        Me.LinhaTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinhaTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaTop.Location = New System.Drawing.Point(8, 4)
        Me.LinhaTop.Name = "LinhaTop"
        Me.LinhaTop.Size = New System.Drawing.Size(534, 2)
        Me.LinhaTop.TabIndex = 8
        '
        'textObs
        '
        Me.textObs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textObs.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textObs.Location = New System.Drawing.Point(13, 12)
        Me.textObs.MaxLength = 500
        Me.textObs.Multiline = True
        Me.textObs.Name = "textObs"
        Me.textObs.Size = New System.Drawing.Size(523, 301)
        Me.textObs.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(10, 318)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(532, 2)
        Me.Label1.TabIndex = 14
        '
        'FormObs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(548, 361)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.linhaRight)
        Me.Controls.Add(Me.linhaLeft)
        Me.Controls.Add(Me.linhaBotton)
        Me.Controls.Add(Me.LinhaTop)
        Me.Controls.Add(Me.textObs)
        Me.KeyPreview = True
        Me.Name = "FormObs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents f12Button As System.Windows.Forms.Button
    Friend WithEvents f9Button As System.Windows.Forms.Button
    Friend WithEvents linhaRight As System.Windows.Forms.Label
    Friend WithEvents linhaLeft As System.Windows.Forms.Label
    Friend WithEvents linhaBotton As System.Windows.Forms.Label
    Friend WithEvents LinhaTop As System.Windows.Forms.Label
    Friend WithEvents textObs As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As Label
End Class
