<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLivro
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLivro))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cb_Livro = New System.Windows.Forms.ComboBox()
        Me.F9 = New System.Windows.Forms.Button()
        Me.F12 = New System.Windows.Forms.Button()
        Me.lv1 = New System.Windows.Forms.Label()
        Me.lv2 = New System.Windows.Forms.Label()
        Me.lh1 = New System.Windows.Forms.Label()
        Me.lh2 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListaComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Livro "
        '
        'cb_Livro
        '
        Me.cb_Livro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Livro.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Livro.FormattingEnabled = True
        Me.cb_Livro.Location = New System.Drawing.Point(73, 25)
        Me.cb_Livro.Name = "cb_Livro"
        Me.cb_Livro.Size = New System.Drawing.Size(261, 24)
        Me.cb_Livro.TabIndex = 0
        '
        'F9
        '
        Me.F9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F9.Image = CType(resources.GetObject("F9.Image"), System.Drawing.Image)
        Me.F9.Location = New System.Drawing.Point(98, 114)
        Me.F9.Name = "F9"
        Me.F9.Size = New System.Drawing.Size(75, 36)
        Me.F9.TabIndex = 2
        Me.F9.Text = "F9"
        Me.F9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F9.UseVisualStyleBackColor = True
        '
        'F12
        '
        Me.F12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.F12.Image = CType(resources.GetObject("F12.Image"), System.Drawing.Image)
        Me.F12.Location = New System.Drawing.Point(194, 115)
        Me.F12.Name = "F12"
        Me.F12.Size = New System.Drawing.Size(75, 35)
        Me.F12.TabIndex = 3
        Me.F12.Text = "F12"
        Me.F12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.F12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.F12.UseVisualStyleBackColor = True
        '
        'lv1
        '
        Me.lv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv1.Location = New System.Drawing.Point(5, 6)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(1, 150)
        Me.lv1.TabIndex = 160
        '
        'lv2
        '
        Me.lv2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lv2.Location = New System.Drawing.Point(358, 4)
        Me.lv2.Name = "lv2"
        Me.lv2.Size = New System.Drawing.Size(1, 152)
        Me.lv2.TabIndex = 161
        '
        'lh1
        '
        Me.lh1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh1.Location = New System.Drawing.Point(4, 6)
        Me.lh1.Name = "lh1"
        Me.lh1.Size = New System.Drawing.Size(357, 3)
        Me.lh1.TabIndex = 162
        '
        'lh2
        '
        Me.lh2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lh2.Location = New System.Drawing.Point(2, 156)
        Me.lh2.Name = "lh2"
        Me.lh2.Size = New System.Drawing.Size(356, 3)
        Me.lh2.TabIndex = 163
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(5, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(356, 3)
        Me.Label2.TabIndex = 164
        '
        'ListaComboBox
        '
        Me.ListaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListaComboBox.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListaComboBox.FormattingEnabled = True
        Me.ListaComboBox.Location = New System.Drawing.Point(73, 64)
        Me.ListaComboBox.Name = "ListaComboBox"
        Me.ListaComboBox.Size = New System.Drawing.Size(74, 24)
        Me.ListaComboBox.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(23, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 16)
        Me.Label3.TabIndex = 165
        Me.Label3.Text = "Lista"
        '
        'FormLivro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 165)
        Me.Controls.Add(Me.ListaComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lh2)
        Me.Controls.Add(Me.lh1)
        Me.Controls.Add(Me.lv2)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.F9)
        Me.Controls.Add(Me.F12)
        Me.Controls.Add(Me.cb_Livro)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "FormLivro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Livro"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cb_Livro As System.Windows.Forms.ComboBox
    Friend WithEvents F9 As System.Windows.Forms.Button
    Friend WithEvents F12 As System.Windows.Forms.Button
    Friend WithEvents lv1 As Label
    Friend WithEvents lv2 As Label
    Friend WithEvents lh1 As Label
    Friend WithEvents lh2 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ListaComboBox As ComboBox
    Friend WithEvents Label3 As Label
End Class
