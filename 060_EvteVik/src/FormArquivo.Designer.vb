<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormArquivo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormArquivo))
        Me.ArquivoListBox = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.F9Button = New System.Windows.Forms.Button()
        Me.CaminhoLabel = New System.Windows.Forms.Label()
        Me.VersaoLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ArquivoListBox
        '
        Me.ArquivoListBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ArquivoListBox.FormattingEnabled = True
        Me.ArquivoListBox.ItemHeight = 14
        Me.ArquivoListBox.Location = New System.Drawing.Point(14, 40)
        Me.ArquivoListBox.Name = "ArquivoListBox"
        Me.ArquivoListBox.Size = New System.Drawing.Size(292, 298)
        Me.ArquivoListBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 382)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(309, 2)
        Me.Label1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(6, 342)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(309, 2)
        Me.Label2.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(6, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(309, 2)
        Me.Label3.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(2, 379)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(313, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(2, 379)
        Me.Label5.TabIndex = 5
        '
        'F9Button
        '
        Me.F9Button.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9Button.Image = CType(resources.GetObject("F9Button.Image"), System.Drawing.Image)
        Me.F9Button.Location = New System.Drawing.Point(123, 350)
        Me.F9Button.Name = "F9Button"
        Me.F9Button.Size = New System.Drawing.Size(75, 25)
        Me.F9Button.TabIndex = 17
        Me.F9Button.Text = "F9"
        Me.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9Button.UseVisualStyleBackColor = True
        '
        'CaminhoLabel
        '
        Me.CaminhoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CaminhoLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaminhoLabel.Location = New System.Drawing.Point(6, 388)
        Me.CaminhoLabel.Name = "CaminhoLabel"
        Me.CaminhoLabel.Size = New System.Drawing.Size(309, 23)
        Me.CaminhoLabel.TabIndex = 18
        Me.CaminhoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VersaoLabel
        '
        Me.VersaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.VersaoLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersaoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VersaoLabel.Location = New System.Drawing.Point(14, 12)
        Me.VersaoLabel.Name = "VersaoLabel"
        Me.VersaoLabel.Size = New System.Drawing.Size(292, 21)
        Me.VersaoLabel.TabIndex = 19
        Me.VersaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormArquivo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 417)
        Me.ControlBox = False
        Me.Controls.Add(Me.VersaoLabel)
        Me.Controls.Add(Me.CaminhoLabel)
        Me.Controls.Add(Me.F9Button)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ArquivoListBox)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.MaximumSize = New System.Drawing.Size(336, 455)
        Me.MinimumSize = New System.Drawing.Size(336, 455)
        Me.Name = "FormArquivo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Arquivos"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ArquivoListBox As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents CaminhoLabel As Label
    Friend WithEvents VersaoLabel As Label
End Class
