<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormDet002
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDet002))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DetalheLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ObservacaoLabel = New System.Windows.Forms.Label()
        Me.ObsTextBox = New System.Windows.Forms.TextBox()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.F5Button = New System.Windows.Forms.Button()
        Me.F11Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(443, 2)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(7, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(443, 2)
        Me.Label2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(7, 153)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(443, 2)
        Me.Label3.TabIndex = 2
        '
        'DetalheLabel
        '
        Me.DetalheLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DetalheLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetalheLabel.ForeColor = System.Drawing.Color.Red
        Me.DetalheLabel.Location = New System.Drawing.Point(17, 13)
        Me.DetalheLabel.Name = "DetalheLabel"
        Me.DetalheLabel.Size = New System.Drawing.Size(419, 22)
        Me.DetalheLabel.TabIndex = 3
        Me.DetalheLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 184)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(448, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 184)
        Me.Label5.TabIndex = 5
        '
        'ObservacaoLabel
        '
        Me.ObservacaoLabel.AutoSize = True
        Me.ObservacaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObservacaoLabel.Location = New System.Drawing.Point(171, 38)
        Me.ObservacaoLabel.Name = "ObservacaoLabel"
        Me.ObservacaoLabel.Size = New System.Drawing.Size(89, 16)
        Me.ObservacaoLabel.TabIndex = 6
        Me.ObservacaoLabel.Text = "Observações"
        '
        'ObsTextBox
        '
        Me.ObsTextBox.Enabled = False
        Me.ObsTextBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObsTextBox.Location = New System.Drawing.Point(17, 57)
        Me.ObsTextBox.Multiline = True
        Me.ObsTextBox.Name = "ObsTextBox"
        Me.ObsTextBox.Size = New System.Drawing.Size(419, 92)
        Me.ObsTextBox.TabIndex = 7
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(174, 158)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(105, 24)
        Me.F9Button.TabIndex = 9
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'F5Button
        '
        Me.F5Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F5Button.Location = New System.Drawing.Point(49, 158)
        Me.F5Button.Name = "F5Button"
        Me.F5Button.Size = New System.Drawing.Size(105, 24)
        Me.F5Button.TabIndex = 8
        Me.F5Button.Text = "F5-Produto"
        Me.F5Button.UseVisualStyleBackColor = True
        '
        'F11Button
        '
        Me.F11Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F11Button.Image = CType(resources.GetObject("F11Button.Image"), System.Drawing.Image)
        Me.F11Button.Location = New System.Drawing.Point(297, 158)
        Me.F11Button.Name = "F11Button"
        Me.F11Button.Size = New System.Drawing.Size(105, 24)
        Me.F11Button.TabIndex = 10
        Me.F11Button.Text = "F11"
        Me.F11Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F11Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F11Button.UseVisualStyleBackColor = True
        '
        'FormDet002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 196)
        Me.ControlBox = False
        Me.Controls.Add(Me.F11Button)
        Me.Controls.Add(Me.F5Button)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.ObsTextBox)
        Me.Controls.Add(Me.ObservacaoLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.DetalheLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "FormDet002"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detalhe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents DetalheLabel As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ObservacaoLabel As Label
    Friend WithEvents ObsTextBox As TextBox
    Friend WithEvents F9Button As Button
    Friend WithEvents F5Button As Button
    Friend WithEvents F11Button As Button
End Class
