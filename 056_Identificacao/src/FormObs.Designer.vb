Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormObs
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormObs))
        Me.textObs = New System.Windows.Forms.TextBox()
        Me.LinhaTop = New System.Windows.Forms.Label()
        Me.linhaBotton = New System.Windows.Forms.Label()
        Me.linhaLeft = New System.Windows.Forms.Label()
        Me.linhaRight = New System.Windows.Forms.Label()
        Me.f9Button = New System.Windows.Forms.Button()
        Me.f12Button = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'textObs
        '
        Me.textObs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textObs.Location = New System.Drawing.Point(20, 37)
        Me.textObs.Multiline = True
        Me.textObs.Name = "textObs"
        Me.textObs.Size = New System.Drawing.Size(515, 281)
        Me.textObs.TabIndex = 0
        '
        'LinhaTop
        '
        Me.LinhaTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LinhaTop.Location = New System.Drawing.Point(12, 9)
        Me.LinhaTop.Name = "LinhaTop"
        Me.LinhaTop.Size = New System.Drawing.Size(531, 2)
        Me.LinhaTop.TabIndex = 1
        '
        'linhaBotton
        '
        Me.linhaBotton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaBotton.Location = New System.Drawing.Point(12, 360)
        Me.linhaBotton.Name = "linhaBotton"
        Me.linhaBotton.Size = New System.Drawing.Size(532, 2)
        Me.linhaBotton.TabIndex = 2
        '
        'linhaLeft
        '
        Me.linhaLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaLeft.Location = New System.Drawing.Point(12, 10)
        Me.linhaLeft.Name = "linhaLeft"
        Me.linhaLeft.Size = New System.Drawing.Size(2, 351)
        Me.linhaLeft.TabIndex = 3
        '
        'linhaRight
        '
        Me.linhaRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.linhaRight.Location = New System.Drawing.Point(541, 10)
        Me.linhaRight.Name = "linhaRight"
        Me.linhaRight.Size = New System.Drawing.Size(2, 351)
        Me.linhaRight.TabIndex = 4
        '
        'f9Button
        '
        Me.f9Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f9Button.Image = CType(resources.GetObject("f9Button.Image"), System.Drawing.Image)
        Me.f9Button.Location = New System.Drawing.Point(199, 323)
        Me.f9Button.Name = "f9Button"
        Me.f9Button.Size = New System.Drawing.Size(75, 30)
        Me.f9Button.TabIndex = 5
        Me.f9Button.Text = "F9"
        Me.f9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f9Button.UseVisualStyleBackColor = True
        '
        'f12Button
        '
        Me.f12Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f12Button.Image = CType(resources.GetObject("f12Button.Image"), System.Drawing.Image)
        Me.f12Button.Location = New System.Drawing.Point(280, 323)
        Me.f12Button.Name = "f12Button"
        Me.f12Button.Size = New System.Drawing.Size(78, 30)
        Me.f12Button.TabIndex = 6
        Me.f12Button.Text = "F12"
        Me.f12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.f12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.f12Button.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'FormObs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 371)
        Me.Controls.Add(Me.f12Button)
        Me.Controls.Add(Me.f9Button)
        Me.Controls.Add(Me.linhaRight)
        Me.Controls.Add(Me.linhaLeft)
        Me.Controls.Add(Me.linhaBotton)
        Me.Controls.Add(Me.LinhaTop)
        Me.Controls.Add(Me.textObs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "FormObs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Observações"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents textObs As TextBox
    Friend WithEvents LinhaTop As Label
    Friend WithEvents linhaBotton As Label
    Friend WithEvents linhaLeft As Label
    Friend WithEvents linhaRight As Label
    Friend WithEvents f9Button As Button
    Friend WithEvents f12Button As Button
    Friend WithEvents Timer1 As Timer
End Class
